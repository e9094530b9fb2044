-- Users read by ClsDBUsers. user_name and user_pwd hold Base64 text.
CREATE TABLE dt_users (
    user_id   INTEGER NOT NULL DEFAULT 0 PRIMARY KEY,
    user_name TEXT    NOT NULL DEFAULT '',
    user_pwd  TEXT    NOT NULL DEFAULT '',
    user_ques TEXT    NOT NULL DEFAULT '',
    user_ans  TEXT    NOT NULL DEFAULT ''
);
