-- The menu database: the users of the store programs.
CREATE TABLE IF NOT EXISTS ID_User (
    GrpID varchar,
    UserID varchar PRIMARY KEY,
    UserName varchar,
    UserPwd varchar,
    Remark varchar
);
