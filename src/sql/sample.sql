-- Sample data for the start command. Rows are numbered from 1 in the order they are inserted.

-- Users 1 to 5. Carol (3) asks for access; Erin (5) already holds some.
INSERT INTO [UserAccounts] ([FirstName], [Surname], [EmailAddress], [UserCultureInfo]) VALUES ('Alice', 'Admin', 'alice@example.com', '');
INSERT INTO [UserAccounts] ([FirstName], [Surname], [EmailAddress], [UserCultureInfo]) VALUES ('Bob', 'Member', 'bob@example.com', '');
INSERT INTO [UserAccounts] ([FirstName], [Surname], [EmailAddress], [UserCultureInfo]) VALUES ('Carol', 'Requester', 'carol@example.com', 'en-AU');
INSERT INTO [UserAccounts] ([FirstName], [Surname], [EmailAddress], [UserCultureInfo]) VALUES ('Dave', 'Approver', 'dave@example.com', '');
INSERT INTO [UserAccounts] ([FirstName], [Surname], [EmailAddress], [UserCultureInfo]) VALUES ('Erin', 'Viewer', 'erin@example.com', '');

-- Security group 1: Alice and Bob.
INSERT INTO [SecurityGroupsMembership] ([SecurityGroupID], [UserID]) VALUES (1, 1);
INSERT INTO [SecurityGroupsMembership] ([SecurityGroupID], [UserID]) VALUES (1, 2);

INSERT INTO [FeaturePermissions] ([Feature], [UserID]) VALUES ('Additional Approvers', 4);

INSERT INTO [SystemSettings] ([SiteURL], [CultureInfo], [IncludeApproversAllRequests], [AccessRequestEmails]) VALUES ('http://localhost:8080', 'en-US', 0, 1);

-- List 1: time-based, admins Alice (directly and through group 1) and Bob (through group 1).
-- List 2 propagates its permissions. List 3 has no admin.
INSERT INTO [PasswordLists] ([PasswordList], [Description], [TreePath], [TimeBasedAccessRequired], [PropagatePermissions], [NoApprovers]) VALUES ('Servers & Routers', 'Core network', '\Infrastructure\Servers & Routers', 1, 0, 3);
INSERT INTO [PasswordLists] ([PasswordList], [Description], [TreePath], [TimeBasedAccessRequired], [PropagatePermissions], [NoApprovers]) VALUES ('Web Sites', '', '\Infrastructure\Web Sites', 0, 1, 1);
INSERT INTO [PasswordLists] ([PasswordList], [Description], [TreePath], [TimeBasedAccessRequired], [PropagatePermissions], [NoApprovers]) VALUES ('Archive', 'Retired systems', '\Archive', 0, 0, 1);

INSERT INTO [PasswordListsACL] ([PasswordListID], [UserID], [SecurityGroupID], [Permissions]) VALUES (1, 1, NULL, 'A');
INSERT INTO [PasswordListsACL] ([PasswordListID], [UserID], [SecurityGroupID], [Permissions]) VALUES (1, NULL, 1, 'A');
INSERT INTO [PasswordListsACL] ([PasswordListID], [UserID], [SecurityGroupID], [Permissions]) VALUES (1, 5, NULL, 'V');
INSERT INTO [PasswordListsACL] ([PasswordListID], [UserID], [SecurityGroupID], [Permissions]) VALUES (2, 1, NULL, 'A');

-- Record 1 is in list 1, record 2 in list 3; Erin may modify record 2.
INSERT INTO [Passwords] ([PasswordListID], [Title], [Description]) VALUES (1, 'Core switch', 'Rack 4');
INSERT INTO [Passwords] ([PasswordListID], [Title], [Description]) VALUES (3, 'Old mail server', '');
INSERT INTO [PasswordsACL] ([PasswordID], [UserID], [SecurityGroupID], [Permissions]) VALUES (2, 5, NULL, 'M');
