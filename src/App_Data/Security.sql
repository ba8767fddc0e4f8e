CREATE TABLE Members (FullName nvarchar(100), Email nvarchar(100), Password nvarchar(50), RegDate datetime DEFAULT CURRENT_TIMESTAMP, Active bit);
CREATE TABLE PageVisits (PageName nvarchar(100), IP nvarchar(50), VisitDate datetime DEFAULT CURRENT_TIMESTAMP);
