-- The tables the page's data layer reads.
CREATE TABLE PrivilegedAccounts (
    PrivilegedAccountID INT PRIMARY KEY,
    UserName VARCHAR(255) NOT NULL,
    Password VARCHAR(255) NOT NULL
);

CREATE TABLE ADDomains (
    ADDomainID INT AUTO_INCREMENT PRIMARY KEY,
    ADDomainNetBIOS VARCHAR(50) NOT NULL,
    FQDN VARCHAR(255) NOT NULL,
    ADDomainLDAP VARCHAR(255) NOT NULL DEFAULT '',
    LDAP BOOLEAN NOT NULL,
    PAReadID INT NOT NULL,
    DefaultDomain BOOLEAN NOT NULL
);

CREATE TABLE SecurityAdminRoles (
    UserName VARCHAR(255) NOT NULL,
    RoleName VARCHAR(100) NOT NULL,
    PRIMARY KEY (UserName, RoleName)
);
