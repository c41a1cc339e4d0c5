-- Table of the document database (IDB) that brariRa reads as IDB.DBO.TBIDB_DOC_INFO, as SQL
-- Server takes it. The SQL Server stand-in (stubs/SqlServer) runs it with
-- --init IDB=004_brariRa/sql/IDB.sql.

CREATE TABLE TBIDB_DOC_INFO (
    GUID            INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    FILENAME_EXT    VARCHAR(500) NOT NULL,
    ADDED_WHO       VARCHAR(50) NULL DEFAULT (SUSER_SNAME()),
    ADDED_WHEN      DATETIME NULL DEFAULT (GETDATE())
);
GO
