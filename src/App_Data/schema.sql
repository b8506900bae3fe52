-- The database in its plainest form. The yes/no columns are BIT, so that they read back as Booleans.
CREATE TABLE PasswordStrengthPolicies (
    PasswordStrengthPolicyID INTEGER PRIMARY KEY,
    CalculationWeightings TEXT NOT NULL,
    MinimumLowerCaseCharacters INTEGER NOT NULL,
    MinimumNumericCharacters INTEGER NOT NULL,
    MinimumSymbolCharacters INTEGER NOT NULL,
    MinimumUpperCaseCharacters INTEGER NOT NULL,
    PreferredPasswordLength INTEGER NOT NULL,
    RequiresUpperAndLowerCase BIT NOT NULL,
    PasswordStrengthCompliance INTEGER NOT NULL,
    ComplianceMandatory BIT NOT NULL
);
INSERT INTO PasswordStrengthPolicies VALUES (1, '50;15;15;20', 1, 1, 1, 1, 12, 1, 60, 1);

CREATE TABLE Users (
    UserID TEXT PRIMARY KEY,
    Password TEXT,
    PasswordScore INTEGER
);

CREATE TABLE FormsPasswordHistory (
    UserID TEXT PRIMARY KEY,
    PasswordHistory TEXT NOT NULL
);
