-- Settings read by ClsDBConfig, one row per setting name (ConfigNameEnum).
-- No rows are needed here: each ClsDBConfig property supplies its own default when its row is
-- missing, and the folder defaults depend on Application.StartupPath.
CREATE TABLE dt_config (
    config_name  TEXT NOT NULL DEFAULT '' PRIMARY KEY,
    config_value TEXT NOT NULL DEFAULT ''
);
