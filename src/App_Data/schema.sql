-- The registry's tables, with only the columns that the reports read.
CREATE TABLE users (
    userid uuid PRIMARY KEY,
    username text NOT NULL UNIQUE,
    fullname text NOT NULL,
    role text NOT NULL
);

CREATE TABLE rformstatus (
    rformstatusid integer PRIMARY KEY,
    rformstatus text NOT NULL
);

-- POLSTForm.Registry_Form_Status names these ids.
INSERT INTO rformstatus VALUES (1, 'Created'), (2, 'Active'), (3, 'Revoked');

CREATE TABLE participant (
    participantid serial PRIMARY KEY,
    registryid text NOT NULL,
    firstname text NOT NULL,
    lastname text NOT NULL,
    birthdate date,
    updatedby uuid REFERENCES users,
    updatedate timestamp,
    archivedby uuid REFERENCES users,
    archivedate timestamp,
    archivereason text
);

CREATE TABLE polstform (
    polstformid serial PRIMARY KEY,
    participantid integer NOT NULL REFERENCES participant,
    rformstatusid integer NOT NULL REFERENCES rformstatus,
    createdby uuid REFERENCES users,
    createdate timestamp,
    updatedby uuid REFERENCES users,
    updatedate timestamp,
    uploadedby uuid REFERENCES users,
    uploaddate timestamp,
    uploadfilename text
);

CREATE TABLE searchhistory (
    shid serial PRIMARY KEY,
    userid uuid NOT NULL REFERENCES users,
    searchdate timestamp NOT NULL,
    registryid text, firstname text, lastname text, middlename text,
    birthday text, birthmonth text, birthyear text, approxage text, genderid text,
    ssn text, address text, city text, county text, state text, zip text
);

CREATE TABLE searchresult (
    shid integer NOT NULL REFERENCES searchhistory,
    participantid integer NOT NULL REFERENCES participant
);
