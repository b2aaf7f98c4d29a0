-- The tables that the site reads, in their plainest form. The start and test commands create
-- App_Data/autoprov.db from this file when it is missing.
CREATE TABLE XWCG_Phones (GUID TEXT PRIMARY KEY, phoneId TEXT, active INTEGER NOT NULL DEFAULT 1, Deleted INTEGER NOT NULL DEFAULT 0, isBrand INTEGER NOT NULL DEFAULT 0, brandId INTEGER NOT NULL DEFAULT 0, setupTemplate TEXT);
-- paramsType: AutoprovConsts.ParamsTypes; messageType: AutoprovConsts.MessageTypes; Params: "name=value" lines.
CREATE TABLE XWCG_Params (GUID TEXT PRIMARY KEY, SchemeGUID TEXT, paramsType INTEGER NOT NULL, messageType INTEGER NOT NULL DEFAULT 0, Params TEXT, active INTEGER NOT NULL DEFAULT 1, Deleted INTEGER NOT NULL DEFAULT 0);
-- SettingType: AutoprovConsts.Intern.SettingType.
CREATE TABLE XWCG_Settings (SettingType INTEGER PRIMARY KEY, settingValue TEXT);
CREATE TABLE XWCG_Files (GUID TEXT PRIMARY KEY, SchemeGUID TEXT, FileName TEXT, FileSize INTEGER, FileBytes BLOB);
CREATE TABLE XWCG_LicenseCodes (GUID TEXT PRIMARY KEY, SchemeGUID TEXT, BrandID INTEGER NOT NULL, CustomerNumber TEXT NOT NULL DEFAULT '', LicenseKey TEXT NOT NULL, IsTestKey INTEGER NOT NULL DEFAULT 0, IsActive INTEGER NOT NULL DEFAULT 1, LicenseCounter INTEGER NOT NULL DEFAULT 0, ValidUntil DATETIME NOT NULL, InvoiceNumber TEXT NOT NULL DEFAULT '', LicenseDate DATETIME NOT NULL);
-- PhoneStatus 0: registered.
CREATE TABLE XWCG_LicenseCodesPhoneIds (LicenseCodeGUID TEXT NOT NULL, PhoneId TEXT NOT NULL, PhoneStatus INTEGER NOT NULL DEFAULT 0);

INSERT INTO XWCG_Settings (SettingType, settingValue) VALUES (0, 'ninja.cfg'), (1, 'ninja_user.cfg'), (2, '10'), (3, '100'), (4, '1'), (5, '0'), (6, '0');
