-- Monitoring areas read by ClsDBPoints. parent_point_id 0 marks a top-level area.
CREATE TABLE dt_points (
    point_id        INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    point_name      TEXT    NOT NULL DEFAULT '',
    parent_point_id INTEGER NOT NULL DEFAULT 0
);
