-- Tables of ObrefenEBTHostService (PostgreSQL).

-- Sessions of the agency's applications that may call the service.
CREATE TABLE activesession (
    sessionid uuid PRIMARY KEY,
    insertdt timestamptz NOT NULL DEFAULT now()
);

-- One row: how to reach the EBT host.
CREATE TABLE systemparameter (
    ebthostuserid text NOT NULL,
    ebthostpassword text NOT NULL,
    retrycount integer NOT NULL,
    timeoutseconds numeric NOT NULL,
    ebthosturl text NOT NULL
);

-- Errors; one error id groups the rows of one exception tree.
CREATE SEQUENCE errorlog_errorid_seq;
CREATE TABLE errorlog (
    id serial PRIMARY KEY,
    errorid integer NOT NULL,
    message text,
    stacktrace text,
    source text,
    description text,
    sessionid uuid,
    errordt timestamptz NOT NULL
);

-- Requests of disconnected (laptop) applications, gzip-compressed.
CREATE TABLE laptopdiffgram (
    id uuid PRIMARY KEY,
    datasetnm text NOT NULL,
    datasetversion text,
    diffgram bytea,
    insertdt timestamptz NOT NULL,
    updatedt timestamptz NOT NULL
);

-- The message type last sent to the EBT host for each card.
CREATE TABLE activecard (
    ewiccardnumber text PRIMARY KEY,
    lastmessagetypecd text NOT NULL,
    lastmessagedt timestamptz NOT NULL
);

-- Every message sent to the EBT host, and each response to it.
CREATE TABLE ebtmessagelog (
    id uuid PRIMARY KEY,
    incf_id uuid,
    ebtmessagetypecd text NOT NULL,
    ebtmessagedt timestamptz NOT NULL,
    ebtmessagecontentsxml text,
    insertstfpid uuid,
    insertdt timestamptz NOT NULL
);

CREATE TABLE ebtmessagelogresponse (
    id uuid PRIMARY KEY,
    ebtml_id uuid NOT NULL REFERENCES ebtmessagelog (id),
    resenddt timestamptz,
    dispositiondt timestamptz NOT NULL,
    dispositioncd text,
    ebthostreturncd text,
    ebtmessageresponsecontentsxml text,
    insertstfpid uuid,
    insertdt timestamptz NOT NULL
);
