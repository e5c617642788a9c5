-- A small sample to try the site with: an administrator (remembered-login cookie in README.md)
-- and two applications

INSERT INTO [dbo].[Users] ([UserName], [Password], [FullName], [UserLevel]) VALUES ('admin', 'admin', 'Administrator', -1);

INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES ('Hotel Booking');
INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES ('Flight Booking');
