-- Schema of database STK in the SQL Server stand-in: the rows the FSA client writes for a check.
CREATE TABLE IF NOT EXISTS stk_FSA (
	IdTranzactie NVARCHAR(50) NOT NULL,
	VIN NVARCHAR(50) NOT NULL,
	Cod NVARCHAR(20) NULL,
	Descriere NVARCHAR(250) NULL,
	TotalCoduri INT NOT NULL
);
CREATE INDEX IF NOT EXISTS IX_stk_FSA_IdTranzactie ON stk_FSA (IdTranzactie);
CREATE INDEX IF NOT EXISTS IX_stk_FSA_VIN ON stk_FSA (VIN);
