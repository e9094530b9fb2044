-- Dates of the storage plans read by ClsPlanDates.
CREATE TABLE dt_plan_dates (
    plan_date_id     INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    plan_id          INTEGER NOT NULL DEFAULT 0,
    plan_date        TEXT    NOT NULL DEFAULT '',
    plan_date_status INTEGER NOT NULL DEFAULT 0
);
