-- Actions of the plan dates read by ClsPlanActions.
CREATE TABLE dt_plan_acts (
    plan_date_id   INTEGER NOT NULL DEFAULT 0,
    act_type       INTEGER NOT NULL DEFAULT 0,
    act_start_time TEXT    NOT NULL DEFAULT '',
    act_end_time   TEXT    NOT NULL DEFAULT '',
    act_interval   INTEGER NOT NULL DEFAULT 0,
    act_order      TEXT    NOT NULL DEFAULT '',
    PRIMARY KEY (plan_date_id, act_type, act_start_time)
);
