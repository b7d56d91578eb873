-- TalmeRen's database SLISM: the QR images that the label reports and the e-invoice read.
CREATE TABLE S_ImageStorage (iSrNo int, iINo int, c001Type varchar(1), gImage image, c050Remarks varchar(50))
GO
