-- Tables that the TV display page reads. Flags are 'Y' or 'N' and never NULL: the page compares them with "Y".
CREATE TABLE display_unit (
    tdn_slno                 integer PRIMARY KEY,
    mh_code                  varchar(2)   NOT NULL,
    tdc_type                 varchar(3)   NOT NULL DEFAULT '',
    tdc_ipaddress            varchar(45)  UNIQUE,
    tdc_displaytitle         varchar(100),
    tdn_notokens             integer,
    tdn_msgscrollduration    integer,
    tdn_doctorscrollduration integer,
    tdn_videowidthperc       integer,
    tdn_videoheightperc      integer,
    tdn_fontsizeproportion   integer,
    tdc_videopos             varchar(3),
    tdc_tokenview            char(1) NOT NULL DEFAULT 'Y',
    tdc_tokenspeech          char(1) NOT NULL DEFAULT 'Y',
    tdc_pcallroom            char(1) NOT NULL DEFAULT 'Y',
    tdc_pid                  char(1) NOT NULL DEFAULT 'Y',
    tdc_pname                char(1) NOT NULL DEFAULT 'Y',
    tdc_pgenderage           char(1) NOT NULL DEFAULT 'Y',
    tdc_pphoto               char(1) NOT NULL DEFAULT 'N',
    tdc_billno               char(1) NOT NULL DEFAULT 'N',
    tdc_doctorview           char(1) NOT NULL DEFAULT 'N',
    tdc_opnexttokenview      char(1) NOT NULL DEFAULT 'N',
    tdc_scrollnews           char(1) NOT NULL DEFAULT 'N',
    tdc_showheader           char(1) NOT NULL DEFAULT 'Y',
    tdc_videodisplay         char(1) NOT NULL DEFAULT 'N'
);

-- Rooms and counters; each shows its calls on one display unit.
CREATE TABLE room (
    trc_code        varchar(10) PRIMARY KEY,
    tdn_slno        integer NOT NULL REFERENCES display_unit,
    trc_displayname varchar(50) NOT NULL,
    trc_countername varchar(50)
);

CREATE TABLE doctor (
    do_code   varchar(10) PRIMARY KEY,
    doc_name  varchar(100) NOT NULL,
    dpc_desc  varchar(100),
    sac_alias varchar(10)
);

CREATE TABLE doctor_leave (
    do_code  varchar(10) NOT NULL REFERENCES doctor,
    dlv_date date NOT NULL,
    PRIMARY KEY (do_code, dlv_date)
);

-- Patients booked with a doctor's session, by token.
CREATE TABLE visit (
    mh_code   varchar(2)  NOT NULL,
    do_code   varchar(10) NOT NULL REFERENCES doctor,
    cs_code   varchar(10) NOT NULL,
    vsn_token integer     NOT NULL,
    pt_no     varchar(20) NOT NULL,
    vsn_date  date        NOT NULL DEFAULT current_date
);

-- A patient called to a room or counter.
CREATE TABLE patient_call (
    pcn_slno             serial PRIMARY KEY,
    mh_code              varchar(2)  NOT NULL,
    trc_code             varchar(10) NOT NULL REFERENCES room,
    pcc_type             varchar(2)  NOT NULL,
    vsn_token            integer,
    pt_no                varchar(20),
    pcc_patientname      varchar(100),
    pcc_pgenderage       varchar(20),
    ptc_patientimagename varchar(100),
    pcc_billno           varchar(20),
    do_code              varchar(10) REFERENCES doctor,
    cs_code              varchar(10),
    pcd_calltime         timestamp NOT NULL DEFAULT now()
);

-- A reception token called to a room; a recall counts up ttn_noofcalls.
CREATE TABLE op_token_call (
    ttn_slno        serial PRIMARY KEY,
    mh_code         varchar(2)  NOT NULL,
    trc_code        varchar(10) NOT NULL REFERENCES room,
    ttn_token       varchar(10) NOT NULL,
    ttn_tokennumber integer     NOT NULL,
    ttn_noofcalls   integer     NOT NULL DEFAULT 1,
    ttd_calltime    timestamp   NOT NULL DEFAULT now()
);

-- Text messages (tsc_displaytype TT) and videos (tsc_filename) with their schedule: a period (tsc_schtype P)
-- or a daily time window, for all centres (AC), one centre (SC, mh_code) or one display (SD, mh_code and tdn_slno).
CREATE TABLE tv_schedule (
    tsc_slno        serial PRIMARY KEY,
    tsc_displaytype varchar(2) NOT NULL,
    tsc_textmessage varchar(500),
    tsc_filename    varchar(500),
    tsc_filetype    char(1),
    tsc_displayin   varchar(2) NOT NULL,
    tsc_schtype     char(1)    NOT NULL,
    tsd_starttime   timestamp  NOT NULL,
    tsd_endtime     timestamp  NOT NULL,
    mh_code         varchar(2),
    tdn_slno        integer
);

CREATE TABLE hospital_settings (
    hs_webimagepath varchar(200) NOT NULL,
    hs_ftpimagepath varchar(200) NOT NULL DEFAULT '',
    hs_ftpusername  varchar(50)  NOT NULL DEFAULT '',
    hs_ftppassword  varchar(50)  NOT NULL DEFAULT ''
);
