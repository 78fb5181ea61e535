-- Sample data: the two AD domains of the sample directory, one reached over LDAPS, each read with
-- its own account, and the sample signed-in user with the security administrator role.
INSERT INTO PrivilegedAccounts (PrivilegedAccountID, UserName, Password) VALUES
    (1, 'CORP\\pareader', 'Reader-Passw0rd-1'),
    (2, 'CORP\\pareader2', 'Reader-Passw0rd-2');

INSERT INTO ADDomains (ADDomainNetBIOS, FQDN, ADDomainLDAP, LDAP, PAReadID, DefaultDomain) VALUES
    ('CORP', 'corp.example.test', '', TRUE, 1, TRUE),
    ('CORPSSL', 'ssl.corp.example.test', '', FALSE, 2, FALSE);

INSERT INTO SecurityAdminRoles (UserName, RoleName) VALUES ('CORP\\secadmin', 'PS Security Groups');
