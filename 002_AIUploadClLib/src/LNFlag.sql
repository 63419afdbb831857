-- LNFlag: the upload library's own table in the shop database. A row marks a record as sent:
-- ID is the record's id, Type its clsSendableBase.eTransType code, Status 'True'.
CREATE TABLE LNFlag (
    ID int NOT NULL,
    Type int NOT NULL,
    Status nvarchar(10) NULL
);
