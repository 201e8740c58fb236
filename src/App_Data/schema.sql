-- Travel_System_Centralized: the tables the admin pages use, with seed data.
-- T-SQL for SQL Server; the stand-in in stubs/ runs it too (dropping IDENTITY(1,1)).
-- Keys are assigned in insert order, starting at 1.

CREATE TABLE [dbo].[Language] (
    [LanguageID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [LanguageName] nvarchar(100) NOT NULL
);

CREATE TABLE [dbo].[Users] (
    [UserID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [FullName] nvarchar(255),
    [JobTitle] nvarchar(255),
    [Mobile] nvarchar(50),
    [Username] nvarchar(100) NOT NULL,
    [Password] nvarchar(100) NOT NULL,
    [UserLevel] int,
    [AgentID] int,
    [CompanyID] int,
    [UserTypeID] int
);

-- Permission bits: add 1, delete 2, edit 4, list 8. Level -1 (administrator) has every right.
CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] int NOT NULL,
    [TableName] nvarchar(255) NOT NULL,
    [Permission] int NOT NULL
);

CREATE TABLE [dbo].[CityDictionary] (
    [DictionaryID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [CityID] int,
    [LanguageID] int,
    [Name] nvarchar(255),
    [Summary] nvarchar(1000),
    [Details] ntext,
    [UserID_Add] int,
    [Date_Add] datetime,
    [UserID_Edit] int,
    [Date_Edit] datetime
);

CREATE TABLE [dbo].[CompanyBranchContactDictionary] (
    [DictionaryID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [ContactID] int,
    [LanguageID] int,
    [Title] nvarchar(255),
    [Details] ntext,
    [Sort] int,
    [Show] bit,
    [UserID_Add] int,
    [Date_Add] datetime,
    [UserID_Edit] int,
    [Date_Edit] datetime
);

CREATE TABLE [dbo].[Company_About] (
    [AboutID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [Title] nvarchar(255)
);

CREATE TABLE [dbo].[Company_AboutDictionary] (
    [DictionaryID] INTEGER IDENTITY(1,1) PRIMARY KEY,
    [AboutID] int,
    [LanguageID] int NOT NULL,
    [Title] nvarchar(500) NOT NULL,
    [Description] ntext
);

INSERT INTO [dbo].[Language] ([LanguageName]) VALUES ('English'), ('Arabic'), ('French');

-- 1 administrator, 2 list-only viewer, 3 guest without rights, 4-25 staff (level 1).
INSERT INTO [dbo].[Users] ([FullName], [JobTitle], [Mobile], [Username], [Password], [UserLevel], [AgentID], [CompanyID], [UserTypeID]) VALUES
('Site Administrator', 'Administrator', '0500000001', 'admin', 'master', -1, NULL, NULL, NULL),
('Read Only Viewer', 'Auditor', '0500000002', 'viewer', 'viewer', 1, NULL, 1, 2),
('Guest User', 'Visitor', '0500000003', 'guest', 'guest', 2, NULL, NULL, NULL),
('Adam Baker', 'Travel Agent', '0500000004', 'abaker', 'pass04', 1, 1, 1, 1),
('Bella Carter', 'Reservations Clerk', '0500000005', 'bcarter', 'pass05', 1, 1, 1, 2),
('Caleb Dawson', 'Tour Guide', '0500000006', 'cdawson', 'pass06', 1, NULL, 2, 1),
('Diana Evans', 'Ticketing Officer', '0500000007', 'devans', 'pass07', 1, 2, 2, 2),
('Ethan Foster', 'Sales Manager', '0500000008', 'efoster', 'pass08', 1, NULL, NULL, NULL),
('Fiona Grant', 'Accountant', '0500000009', 'fgrant', 'pass09', 1, 2, 1, 3),
('George Hughes', 'Driver', '0500000010', 'ghughes', 'pass10', 1, NULL, 3, 1),
('Hannah Irving', 'Customer Service', '0500000011', 'hirving', 'pass11', 1, 3, 3, 2),
('Isaac Jensen', 'Travel Agent', '0500000012', 'ijensen', 'pass12', 1, NULL, NULL, 1),
('Julia Kemp', 'Marketing Officer', '0500000013', 'jkemp', 'pass13', 1, 3, 1, NULL),
('Kevin Lowe', 'Visa Officer', '0500000014', 'klowe', 'pass14', 1, NULL, 2, 3),
('Laura Mills', 'Hotel Coordinator', '0500000015', 'lmills', 'pass15', 1, 4, 2, 1),
('Martin Nash', 'Branch Manager', '0500000016', 'mnash', 'pass16', 1, NULL, 3, 2),
('Nora Owens', 'Reservations Clerk', '0500000017', 'nowens', 'pass17', 1, 4, NULL, NULL),
('Oscar Price', 'Tour Guide', '0500000018', 'oprice', 'pass18', 1, NULL, 1, 1),
('Paula Quinn', 'Ticketing Officer', '0500000019', 'pquinn', 'pass19', 1, 5, 1, 2),
('Robert Reid', 'IT Support', '0500000020', 'rreid', 'pass20', 1, NULL, NULL, 3),
('Sara Stone', 'Travel Agent', '0500000021', 'sstone', 'pass21', 1, 5, 2, 1),
('Thomas Turner', 'Driver', '0500000022', 'tturner', 'pass22', 1, NULL, 3, NULL),
('Ursula Vance', 'Customer Service', '0500000023', 'uvance', 'pass23', 1, 6, 3, 2),
('Victor Walsh', 'Accountant', '0500000024', 'vwalsh', 'pass24', 1, NULL, NULL, 3),
('Wendy Young', 'Sales Agent', '0500000025', 'wyoung', 'pass25', 1, 6, 1, 1);

-- Level 1 may list these tables but not add, edit or delete; level 2 has no rights at all.
INSERT INTO [dbo].[UserLevelPermissions] ([UserLevelID], [TableName], [Permission]) VALUES
(1, 'CityDictionary', 8),
(1, 'CompanyBranchContactDictionary', 8),
(1, 'Company_AboutDictionary', 8),
(1, 'Users', 8);

INSERT INTO [dbo].[CityDictionary] ([CityID], [LanguageID], [Name], [Summary], [Details], [UserID_Add], [Date_Add], [UserID_Edit], [Date_Edit]) VALUES
(1, 1, 'Cairo', 'Capital of Egypt on the Nile.', 'Home of the Giza pyramids and the Egyptian Museum.', 1, '2024-01-10 09:00:00', 2, '2024-02-01 14:30:00'),
(1, 2, 'Al Qahira', 'Cairo, Arabic entry.', 'Arabic description of Cairo.', 1, '2024-01-10 09:05:00', 2, '2024-02-01 14:35:00'),
(2, 3, 'Paris', 'Capitale de la France.', 'La tour Eiffel et le Louvre.', 1, '2024-01-11 10:00:00', 2, '2024-02-02 11:00:00'),
(3, 9, 'Dubai', 'Entry in a language that is not defined.', 'Its language ID matches no language.', 1, '2024-01-12 08:15:00', 2, '2024-02-03 16:45:00'),
(4, 1, 'Istanbul', 'City on the Bosphorus.', 'Never edited since it was added.', 1, '2024-01-13 12:00:00', NULL, NULL);

INSERT INTO [dbo].[CompanyBranchContactDictionary] ([ContactID], [LanguageID], [Title], [Details], [Sort], [Show], [UserID_Add], [Date_Add], [UserID_Edit], [Date_Edit]) VALUES
(1, 1, 'Head Office Phone', '+20 2 1234 5678', 1, 1, 1, '2024-03-01 09:00:00', 2, '2024-03-05 10:00:00'),
(1, 2, 'Head Office Phone (Arabic)', '+20 2 1234 5678', 2, 0, 1, '2024-03-01 09:10:00', 2, '2024-03-05 10:10:00'),
(2, 1, 'Branch Email', 'branch@example.com', 3, 1, 1, '2024-03-02 11:00:00', NULL, NULL),
(3, 3, 'Adresse de la succursale', '12 rue de la Paix, Paris', 4, 0, 1, '2024-03-03 15:20:00', 2, '2024-03-06 08:00:00');

INSERT INTO [dbo].[Company_About] ([Title]) VALUES ('Who We Are'), ('Our Mission'), ('Our History');

INSERT INTO [dbo].[Company_AboutDictionary] ([AboutID], [LanguageID], [Title], [Description]) VALUES
(1, 1, 'Who We Are', 'A travel company serving the region since 1995.'),
(2, 3, 'Notre mission', 'Rendre le voyage simple pour tous.');
