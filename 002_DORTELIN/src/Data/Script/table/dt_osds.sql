-- OSD settings per device read by ClsDBOSDs.
CREATE TABLE dt_osds (
    device_id          INTEGER NOT NULL DEFAULT 0,
    osd_token          TEXT    NOT NULL DEFAULT '',
    osd_type           TEXT    NOT NULL DEFAULT '',
    osd_pos_type       TEXT    NOT NULL DEFAULT '',
    osd_pos_x          REAL    NOT NULL DEFAULT 0,
    osd_pos_y          REAL    NOT NULL DEFAULT 0,
    osd_txt_type       TEXT    NOT NULL DEFAULT '',
    osd_txt_date_fmt   TEXT    NOT NULL DEFAULT '',
    osd_txt_time_fmt   TEXT    NOT NULL DEFAULT '',
    osd_txt_fsize      INTEGER NOT NULL DEFAULT 0,
    osd_txt_fcolor_x   REAL    NOT NULL DEFAULT 0,
    osd_txt_fcolor_y   REAL    NOT NULL DEFAULT 0,
    osd_txt_fcolor_z   REAL    NOT NULL DEFAULT 0,
    osd_txt_bcolor_x   REAL    NOT NULL DEFAULT 0,
    osd_txt_bcolor_y   REAL    NOT NULL DEFAULT 0,
    osd_txt_bcolor_z   REAL    NOT NULL DEFAULT 0,
    osd_txt_plain      TEXT    NOT NULL DEFAULT '',
    osd_txt_ex_channel INTEGER NOT NULL DEFAULT 0,
    osd_img_path       TEXT    NOT NULL DEFAULT '',
    PRIMARY KEY (device_id, osd_token)
);
