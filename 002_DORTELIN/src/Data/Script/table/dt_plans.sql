-- Storage plans read by ClsPlans. plan_type: 0 day, 1 week, 2 other (ClsPlans.PlanTypeEnum).
CREATE TABLE dt_plans (
    plan_id      INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    plan_name    TEXT    NOT NULL DEFAULT '',
    plan_type    INTEGER NOT NULL DEFAULT 0,
    plan_enabled INTEGER NOT NULL DEFAULT 0,
    device_id    INTEGER NOT NULL DEFAULT 0
);
