-- Blood bank search: the tables the page reads and writes, on PostgreSQL (the stand-in for the
-- hospital's Oracle database). The where-fragments of the code-behind run on them as they are.
-- HO_CODE is the hospital a row belongs to ('' where the larger program's login set none).

CREATE TABLE IF NOT EXISTS BB_BLOODGROUP (
    BG_CODE   varchar(10) PRIMARY KEY,
    BGC_ALIAS varchar(10) NOT NULL
);

CREATE TABLE IF NOT EXISTS BB_CAMP (
    CAMPN_ID    varchar(20) PRIMARY KEY,
    CAMPC_NAME  varchar(100) NOT NULL,
    CAMPC_PLACE varchar(100),
    CAMPD_DATE  date,
    HO_CODE     varchar(20) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS BB_RACK (
    BBRC_RACKID   varchar(20) PRIMARY KEY,
    BBRC_RACKNAME varchar(100) NOT NULL,
    HO_CODE       varchar(20) NOT NULL DEFAULT ''
);

INSERT INTO BB_BLOODGROUP (BG_CODE, BGC_ALIAS) VALUES
    ('1', 'A+'), ('2', 'A-'), ('3', 'B+'), ('4', 'B-'),
    ('5', 'AB+'), ('6', 'AB-'), ('7', 'O+'), ('8', 'O-')
ON CONFLICT DO NOTHING;
