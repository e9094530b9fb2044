-- Devices read by ClsDBDevices. username and password hold Base64 text.
CREATE TABLE dt_devices (
    device_name TEXT    NOT NULL DEFAULT '',
    device_id   INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    point_id    INTEGER NOT NULL DEFAULT 0,
    device_ip   TEXT    NOT NULL DEFAULT '',
    device_port INTEGER NOT NULL DEFAULT 0,
    username    TEXT    NOT NULL DEFAULT '',
    password    TEXT    NOT NULL DEFAULT ''
);
