-- Custom presets read by ClsDBPresets.
CREATE TABLE dt_presets (
    preset_id      INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    preset_name    TEXT    NOT NULL DEFAULT '',
    preset_value   INTEGER NOT NULL DEFAULT 0,
    preset_tooltip TEXT    NOT NULL DEFAULT '',
    preset_image   INTEGER NOT NULL DEFAULT 0,
    preset_order   INTEGER NOT NULL DEFAULT 0
);
