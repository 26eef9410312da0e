-- Sample data for the tables of schema.sql (accepted by SQL Server and by SQLite).
-- Users: admin / admin (Administrator, level -1) and staff / staff (level 1).

INSERT INTO [dbo].[UserLevels] ([UserLevelID], [UserLevelName]) VALUES
(-1, 'Administrator'),
(1, 'Staff');

-- Permission bits: 1 add, 2 delete, 4 edit, 8 list, 16 view. Staff may only list and view terms.
INSERT INTO [dbo].[UserLevelPermissions] ([UserLevelID], [TableName], [Permission]) VALUES
(1, 'CompanyTerms', 24);

INSERT INTO [dbo].[Users] ([UserID], [UserName], [Password], [FullName], [UserLevelID]) VALUES
(1, 'admin', 'admin', 'Administrator', -1),
(2, 'staff', 'staff', 'Staff Member', 1);

INSERT INTO [dbo].[Country] ([CountryID], [Name_Unused], [IsActiveWebsite]) VALUES
(1, 'Egypt', 1),
(2, 'Saudi Arabia', 1),
(3, 'United Arab Emirates', 1),
(4, 'Jordan', 0);

INSERT INTO [dbo].[Agents] ([AgentID], [AgentName_Unused], [CountryID], [Phone], [Fax], [Email], [WebSite], [HotLine], [SenderEmail], [SenderName], [BCC], [GoogleMap], [Show], [UserID_Add], [Date_Add], [UserID_Edit], [Date_Edit]) VALUES
(1, 'Nile Star Travel', 1, '+20 2 444 2001', '+20 2 555 1001', 'info@nilestartravel.example', 'http://www.nilestartravel.example', '1601', 'booking@nilestartravel.example', 'Nile Star Travel Bookings', NULL, NULL, 1, 1, '2023-02-02 09:01:00', 2, '2024-02-03 10:01:00'),
(2, 'Desert Rose Tours', 2, '+20 2 444 2002', '+20 2 555 1002', 'info@desertrosetours.example', 'http://www.desertrosetours.example', '1602', 'booking@desertrosetours.example', 'Desert Rose Tours Bookings', NULL, NULL, 1, 1, '2023-03-03 09:02:00', 1, '2024-03-04 10:02:00'),
(3, 'Gulf Horizon Travel', 3, '+20 2 444 2003', '+20 2 555 1003', 'info@gulfhorizontravel.example', 'http://www.gulfhorizontravel.example', '1603', 'booking@gulfhorizontravel.example', 'Gulf Horizon Travel Bookings', NULL, NULL, 1, 2, '2023-04-04 09:03:00', 2, '2024-04-05 10:03:00'),
(4, 'Petra Gate Tours', 4, '+20 2 444 2004', '+20 2 555 1004', 'info@petragatetours.example', 'http://www.petragatetours.example', '1604', 'booking@petragatetours.example', 'Petra Gate Tours Bookings', NULL, NULL, 1, 1, '2023-05-05 09:04:00', NULL, NULL),
(5, 'Red Sea Holidays', 1, '+20 2 444 2005', NULL, 'info@redseaholidays.example', 'http://www.redseaholidays.example', '1605', 'booking@redseaholidays.example', 'Red Sea Holidays Bookings', NULL, NULL, 1, 1, '2023-06-06 09:05:00', 2, '2024-06-07 10:05:00'),
(6, 'Cairo Express Travel', 1, '+20 2 444 2006', '+20 2 555 1006', 'info@cairoexpresstravel.example', 'http://www.cairoexpresstravel.example', '1606', 'booking@cairoexpresstravel.example', 'Cairo Express Travel Bookings', NULL, NULL, 0, 2, '2023-07-07 09:06:00', 1, '2024-07-08 10:06:00'),
(7, 'Oasis Journeys', 2, '+20 2 444 2007', '+20 2 555 1007', 'info@oasisjourneys.example', NULL, '1607', 'booking@oasisjourneys.example', 'Oasis Journeys Bookings', NULL, NULL, 1, 1, '2023-08-08 09:07:00', 2, '2024-08-09 10:07:00'),
(8, 'Falcon Wings Tours', 3, '+20 2 444 2008', '+20 2 555 1008', 'info@falconwingstours.example', 'http://www.falconwingstours.example', '1608', 'booking@falconwingstours.example', 'Falcon Wings Tours Bookings', NULL, NULL, 1, 1, '2023-09-09 09:08:00', NULL, NULL),
(9, 'Pyramids Travel Center', 4, '+20 2 444 2009', '+20 2 555 1009', 'info@pyramidstravelcenter.example', 'http://www.pyramidstravelcenter.example', '1609', 'booking@pyramidstravelcenter.example', 'Pyramids Travel Center Bookings', NULL, NULL, 1, 2, '2023-10-10 09:09:00', 2, '2024-10-11 10:09:00'),
(10, 'Arabian Nights Tours', 1, '+20 2 444 2010', NULL, 'info@arabiannightstours.example', 'http://www.arabiannightstours.example', '1610', 'booking@arabiannightstours.example', 'Arabian Nights Tours Bookings', NULL, NULL, 1, 1, '2023-11-11 09:10:00', 1, '2024-11-12 10:10:00'),
(11, 'Blue Lagoon Travel', 2, '+20 2 444 2011', '+20 2 555 1011', 'info@bluelagoontravel.example', 'http://www.bluelagoontravel.example', '1611', 'booking@bluelagoontravel.example', 'Blue Lagoon Travel Bookings', NULL, NULL, 1, 1, '2023-12-12 09:11:00', 2, '2024-12-13 10:11:00'),
(12, 'Crescent Moon Holidays', 3, '+20 2 444 2012', '+20 2 555 1012', 'info@crescentmoonholidays.example', 'http://www.crescentmoonholidays.example', '1612', 'booking@crescentmoonholidays.example', 'Crescent Moon Holidays Bookings', NULL, NULL, 0, 2, '2023-01-13 09:12:00', NULL, NULL),
(13, 'Golden Sands Travel', 1, '+20 2 444 2013', '+20 2 555 1013', 'info@goldensandstravel.example', 'http://www.goldensandstravel.example', '1613', 'booking@goldensandstravel.example', 'Golden Sands Travel Bookings', NULL, NULL, 1, 1, '2023-02-14 09:13:00', 2, '2024-02-15 10:13:00'),
(14, 'Palm Tree Tours', 2, '+20 2 444 2014', '+20 2 555 1014', 'info@palmtreetours.example', NULL, '1614', 'booking@palmtreetours.example', 'Palm Tree Tours Bookings', NULL, NULL, 1, 1, '2023-03-15 09:14:00', 1, '2024-03-16 10:14:00'),
(15, 'Sahara Trails', 3, '+20 2 444 2015', NULL, 'info@saharatrails.example', 'http://www.saharatrails.example', '1615', 'booking@saharatrails.example', 'Sahara Trails Bookings', NULL, NULL, 1, 2, '2023-04-16 09:15:00', 2, '2024-04-17 10:15:00'),
(16, 'Dune Riders Travel', 1, '+20 2 444 2016', '+20 2 555 1016', 'info@duneriderstravel.example', 'http://www.duneriderstravel.example', '1616', 'booking@duneriderstravel.example', 'Dune Riders Travel Bookings', NULL, NULL, 1, 1, '2023-05-17 09:16:00', NULL, NULL),
(17, 'Pearl Coast Holidays', 2, '+20 2 444 2017', '+20 2 555 1017', 'info@pearlcoastholidays.example', 'http://www.pearlcoastholidays.example', '1617', 'booking@pearlcoastholidays.example', 'Pearl Coast Holidays Bookings', NULL, NULL, 1, 1, '2023-06-18 09:17:00', 2, '2024-06-19 10:17:00'),
(18, 'Jasmine Travel', 3, '+20 2 444 2018', '+20 2 555 1018', 'info@jasminetravel.example', 'http://www.jasminetravel.example', '1618', 'booking@jasminetravel.example', 'Jasmine Travel Bookings', NULL, NULL, 0, 2, '2023-07-19 09:18:00', 1, '2024-07-20 10:18:00'),
(19, 'Lotus Tours', 4, '+20 2 444 2019', '+20 2 555 1019', 'info@lotustours.example', 'http://www.lotustours.example', '1619', 'booking@lotustours.example', 'Lotus Tours Bookings', NULL, NULL, 1, 1, '2023-08-20 09:19:00', 2, '2024-08-21 10:19:00'),
(20, 'Cedar Travel House', 1, '+20 2 444 2020', NULL, 'info@cedartravelhouse.example', 'http://www.cedartravelhouse.example', '1620', 'booking@cedartravelhouse.example', 'Cedar Travel House Bookings', NULL, NULL, 1, 1, '2023-09-21 09:20:00', NULL, NULL),
(21, 'Amber Way Tours', 2, '+20 2 444 2021', '+20 2 555 1021', 'info@amberwaytours.example', NULL, '1621', 'booking@amberwaytours.example', 'Amber Way Tours Bookings', NULL, NULL, 1, 2, '2023-10-22 09:21:00', 2, '2024-10-23 10:21:00'),
(22, 'Coral Reef Travel', 3, '+20 2 444 2022', '+20 2 555 1022', 'info@coralreeftravel.example', 'http://www.coralreeftravel.example', '1622', 'booking@coralreeftravel.example', 'Coral Reef Travel Bookings', NULL, NULL, 1, 1, '2023-11-23 09:22:00', 1, '2024-11-24 10:22:00'),
(23, 'Silk Road Journeys', 1, '+20 2 444 2023', '+20 2 555 1023', 'info@silkroadjourneys.example', 'http://www.silkroadjourneys.example', '1623', 'booking@silkroadjourneys.example', 'Silk Road Journeys Bookings', NULL, NULL, 1, 1, '2023-12-24 09:23:00', 2, '2024-12-25 10:23:00'),
(24, 'Sunrise Travel Agency', 2, '+20 2 444 2024', '+20 2 555 1024', 'info@sunrisetravelagency.example', 'http://www.sunrisetravelagency.example', '1624', 'booking@sunrisetravelagency.example', 'Sunrise Travel Agency Bookings', NULL, NULL, 0, 2, '2023-01-25 09:24:00', NULL, NULL),
(25, 'Zenith Tours', 3, '+20 2 444 2025', NULL, 'info@zenithtours.example', 'http://www.zenithtours.example', '1625', 'booking@zenithtours.example', 'Zenith Tours Bookings', NULL, NULL, 1, 1, '2023-02-26 09:25:00', 2, '2024-02-27 10:25:00');

INSERT INTO [dbo].[Language] ([LanguageID], [LanguageName]) VALUES
(1, 'Arabic'),
(2, 'English');

INSERT INTO [dbo].[CompanyBranchDictionary] ([DictionaryID], [BranchID], [LanguageID], [Name], [Address]) VALUES
(1, 1, 1, 'Cairo Branch (AR)', '12 Tahrir Square, Cairo'),
(2, 1, 2, 'Cairo Branch', '12 Tahrir Square, Cairo'),
(3, 2, 2, 'Dubai Branch', '45 Sheikh Zayed Road, Dubai');

INSERT INTO [dbo].[Company] ([CompanyID], [Name_Unused]) VALUES
(1, 'Travel Group Holding'),
(2, 'Sky Line Travel Company');

INSERT INTO [dbo].[Application] ([ApplicationID], [ApplicationName], [ApplicationName_EN], [Show_About], [Show_Terms], [Show_FAQ], [Show_The_Travel_System_Website], [ViewsAR], [ViewsEN]) VALUES
(1, 'Flights App', 'Flights', 1, 1, 1, 1, 120, 340),
(2, 'Hotels App', 'Hotels', 1, 1, 0, 0, 80, 95),
(3, 'Tours App', 'Tours', 0, 1, 1, 0, 15, 40);

INSERT INTO [dbo].[CompanyTerms] ([CompanyTermsID], [CompanyID], [Name_Unused], [ApplicationIDs]) VALUES
(1, 1, 'General Terms', '1,2'),
(2, 2, 'Booking Terms', '3');

INSERT INTO [dbo].[CompanyTermsDictionary] ([CompanyTermsDictionaryID], [CompanyTermsID], [LanguageID], [Terms]) VALUES
(1, 1, 1, 'General terms (Arabic text)'),
(2, 1, 2, 'General terms: bookings are confirmed after payment.'),
(3, 2, 1, 'Booking terms (Arabic text)'),
(4, 2, 2, 'Booking terms: cancellations up to 48 hours before travel are free.');

INSERT INTO [dbo].[UploadFiles] ([UploadFileID], [Upload], [Title], [UserID_Add], [Date_Add], [UserID_Edit], [Date_Edit]) VALUES
(1, 'sample1.txt', 'Price list', 1, '2024-01-10 08:30:00', 1, '2024-02-01 12:00:00'),
(2, 'sample2.txt', 'Visa requirements', 1, '2024-03-05 14:15:00', 2, '2024-03-06 09:45:00'),
(3, 'sample3.txt', 'Travel checklist', 2, '2024-04-20 16:00:00', NULL, NULL);
