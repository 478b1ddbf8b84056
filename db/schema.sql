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

-- Patients; names are stored in capitals, as the patient search compares them.
CREATE TABLE IF NOT EXISTS PATIENT (
    PT_NO          varchar(20) PRIMARY KEY,
    PTC_SALUTATION varchar(10),
    PTC_PTNAME     varchar(100) NOT NULL,
    PTD_DOB        date,
    PTC_SEX        varchar(10),
    PTC_ADDRESS    varchar(200),
    PTC_PRPHONE    varchar(20),
    PTC_MOBILE     varchar(20),
    PTC_BLOODGROUP varchar(10) REFERENCES BB_BLOODGROUP,
    HO_CODE        varchar(20) NOT NULL DEFAULT ''
);

-- Blood bags: components, the component separation header (lot, process and expiry dates) and
-- its bags. Issued status: Y issued, N not issued, D marked as damage. Screening: S screened,
-- N not screened, R sent for re-screening.
CREATE TABLE IF NOT EXISTS BB_COMPONENT (
    BCC_COMPONENTID   integer PRIMARY KEY,
    BCC_COMPONENTNAME varchar(10) NOT NULL,
    BCC_DESCRIPTION   varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS BB_COMPSEP_HEADER (
    BCSH_ID          serial PRIMARY KEY,
    BCSH_LOTNO       varchar(20),
    BCSH_PROCESSDATE date,
    BCSH_EXPIRYDATE  date NOT NULL,
    BCSH_PROCESSEDBY varchar(50),
    HO_CODE          varchar(20) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS BB_COMPSEP_DETAIL (
    BCSD_FINALBAGNO       varchar(30) PRIMARY KEY,
    BCSH_ID               integer NOT NULL REFERENCES BB_COMPSEP_HEADER,
    BCC_COMPONENTID       integer NOT NULL REFERENCES BB_COMPONENT,
    BCSD_BLOODGROUP       varchar(10) REFERENCES BB_BLOODGROUP,
    BCSD_BLOODVOLUME      integer,
    BCSD_EXPIRYPERIODDAYS integer,
    BCSD_ISSUEDSTATUS     varchar(1) NOT NULL DEFAULT 'N',
    BCSD_RACKID           varchar(20) REFERENCES BB_RACK,
    BCSD_SEGMENTNO        varchar(30),
    BCSD_SCREENING        varchar(1) NOT NULL DEFAULT 'N',
    BCSD_REMARKS          varchar(200),
    BR_PATIENTID          varchar(20) REFERENCES PATIENT
);

INSERT INTO BB_COMPONENT (BCC_COMPONENTID, BCC_COMPONENTNAME, BCC_DESCRIPTION) VALUES
    (1, 'FFP', 'Fresh Frozen Plasma'), (2, 'CRYO', 'Cryoprecipitate'),
    (3, 'PLC', 'Platelet Concentrates'), (4, 'RBC', 'Red blood cells')
ON CONFLICT DO NOTHING;

-- Donors, the camp each gave at, and their bleedings (what the Bleeded Count counts).
CREATE TABLE IF NOT EXISTS BB_DONOR (
    DNN_ID        serial PRIMARY KEY,
    DNC_NAME      varchar(100) NOT NULL,
    DNC_GROUP     varchar(10) REFERENCES BB_BLOODGROUP,
    DNC_MOBILE    varchar(20),
    DNC_ADDRESS   varchar(200),
    DNC_SEX       varchar(10),
    DND_DOB       date,
    DNN_WEIGHT    numeric(5, 1),
    DNC_NATION    varchar(50),
    DNC_MARRIED   varchar(10),
    DNC_DONORTYPE varchar(30),
    CAMPN_ID      varchar(20) REFERENCES BB_CAMP,
    HO_CODE       varchar(20) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS BB_BLEEDING (
    BBN_ID  serial PRIMARY KEY,
    DNN_ID  integer NOT NULL REFERENCES BB_DONOR,
    BBD_DATE date NOT NULL
);

-- Reminders waiting for the larger program's SMS gateway, which sends them and sets SMSC_SENT.
CREATE TABLE IF NOT EXISTS SMS_OUTBOX (
    SMSN_ID      serial PRIMARY KEY,
    SMSC_MOBILE  varchar(20) NOT NULL,
    SMSC_TEXT    varchar(500) NOT NULL,
    HO_CODE      varchar(20) NOT NULL DEFAULT '',
    SMSD_CREATED timestamp NOT NULL,
    SMSC_SENT    varchar(1) NOT NULL DEFAULT 'N'
);
