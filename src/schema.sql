-- The tables of the blood bank approval page (BloodBankBLL).
CREATE TABLE IF NOT EXISTS bb_doctors (
    ho_code  varchar(20)  NOT NULL,
    do_code  varchar(20)  NOT NULL,
    doc_name varchar(100) NOT NULL,
    dpc_desc varchar(100) NOT NULL DEFAULT '',
    PRIMARY KEY (ho_code, do_code)
);

CREATE TABLE IF NOT EXISTS bb_screenings (
    ho_code                 varchar(20)  NOT NULL,
    screening_code          varchar(20)  NOT NULL,
    donor_type              varchar(30)  NOT NULL DEFAULT '',
    donor_id                varchar(20)  NOT NULL DEFAULT '',
    donor_name              varchar(100) NOT NULL DEFAULT '',
    blood_group             varchar(5)   NOT NULL DEFAULT '',
    max_blood_drawn         numeric      NOT NULL DEFAULT 0,
    hemo                    numeric      NOT NULL DEFAULT 0,
    bf_types                varchar(50)  NOT NULL DEFAULT '',
    diagnosis               varchar(200) NOT NULL DEFAULT '',
    lab_technician          varchar(100) NOT NULL DEFAULT '',
    bleeding_recommendation varchar(200) NOT NULL DEFAULT '',
    rec_status              char(1)      NOT NULL DEFAULT 'Y',  -- Y: the record is active
    approval_status         char(1)      NOT NULL DEFAULT 'P',  -- P pending, A approved/recommended, R rejected/not recommended
    do_code                 varchar(20),                        -- the doctor who decided
    exam_remarks            varchar(500),
    mode                    varchar(5),
    reason                  varchar(100),
    PRIMARY KEY (ho_code, screening_code)
);
