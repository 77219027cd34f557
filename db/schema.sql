-- Dialysis machines and the bookings made on them.
CREATE TABLE EQUIPMENT (
    EQ_CODE   varchar(10) PRIMARY KEY,
    EQ_NAME   varchar(100) NOT NULL
);

CREATE TABLE DIAL_BOOKING (
    DBN_SLNO        bigserial PRIMARY KEY,
    PT_NO           varchar(20),
    DBC_PTNAME      varchar(100) NOT NULL,
    DBC_PTADD1      varchar(200),
    DBC_PTMOBILE    varchar(20),
    DBC_RDNOTES     varchar(200),
    EQ_CODE         varchar(10) NOT NULL REFERENCES EQUIPMENT,
    DBD_BOOKDATE    date NOT NULL,
    DBD_BOOKFRMTIME timestamp NOT NULL,
    DBD_BOOKTOTIME  timestamp NOT NULL,
    DBC_REMARKS     text,
    DBC_BOOKCANCEL  char(1) NOT NULL DEFAULT 'N',
    DBC_CANCELUSER  varchar(20)
);
