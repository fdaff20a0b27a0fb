CREATE TABLE objAvail (
    avail_UniId INT IDENTITY(1,1) PRIMARY KEY,
    avail_ForeignTable NVARCHAR(50) NOT NULL,
    avail_ForeignId INT NOT NULL,
    avail_AvailType INT NOT NULL DEFAULT 0,
    avail_PostCode NVARCHAR(10),
    avail_City NVARCHAR(50),
    avail_Address NVARCHAR(100),
    avail_Country INT,
    avail_PreFix NVARCHAR(10),
    avail_Number NVARCHAR(20),
    avail_Internet NVARCHAR(100),
    avail_Contact NVARCHAR(100),
    avail_Home BIT NOT NULL DEFAULT 0,
    avail_Post BIT NOT NULL DEFAULT 0,
    avail_Invoice BIT NOT NULL DEFAULT 0,
    avail_Work BIT NOT NULL DEFAULT 0,
    avail_Mobile BIT NOT NULL DEFAULT 0,
    avail_Fax BIT NOT NULL DEFAULT 0,
    avail_Mail BIT NOT NULL DEFAULT 0,
    avail_WebPage BIT NOT NULL DEFAULT 0,
    avail_EInvoiceMail BIT NOT NULL DEFAULT 0,
    avail_Spam BIT NOT NULL DEFAULT 0
);

CREATE TABLE istCountry (
    country_UniId INT PRIMARY KEY,
    country_NameHun NVARCHAR(50) NOT NULL,
    country_SysActive BIT NOT NULL DEFAULT 1
);

CREATE TABLE istCity (
    city_UniId INT PRIMARY KEY,
    city_PostCode NVARCHAR(10) NOT NULL,
    city_Name NVARCHAR(50) NOT NULL
);

INSERT INTO istCountry (country_UniId, country_NameHun, country_SysActive) VALUES
    (1, N'Magyarország', 1), (2, N'Ausztria', 1), (3, N'Németország', 1), (4, N'Szlovákia', 1), (5, N'Jugoszlávia', 0);

INSERT INTO istCity (city_UniId, city_PostCode, city_Name) VALUES
    (1, N'1011', N'Budapest'), (2, N'4024', N'Debrecen'), (3, N'6720', N'Szeged'), (4, N'7621', N'Pécs'), (5, N'9021', N'Győr');
