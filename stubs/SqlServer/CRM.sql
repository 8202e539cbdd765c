-- Stands in for the merchandise/CRM program's SQL Server database (addresses, contacts, licence)
-- and its CRM mail tables: one database, as modSEPA's CRM connection reads both. Only the tables and
-- columns that the program's SQL names (modSEPA, frmCRMMailKonto, frmAdressExIm, frmUmstellung.WWSConversion.Protocol).
-- Loaded into MariaDB by start.sh.
CREATE DATABASE IF NOT EXISTS CRM;
USE CRM;
CREATE TABLE IF NOT EXISTS Adressenstamm (
  Kunden_Nr VARCHAR(20) NOT NULL PRIMARY KEY,
  Name1 VARCHAR(100), Name2 VARCHAR(100), Reserve13 VARCHAR(100), Straße1 VARCHAR(100), PLZ1 VARCHAR(10), Ort1 VARCHAR(100), Land1 VARCHAR(3), Haupt_Email VARCHAR(255),
  Kontonummer1 VARCHAR(20), Bankleitzahl1 VARCHAR(20), IBAN1 VARCHAR(34), SWIFT1 VARCHAR(11),
  Kontonummer2 VARCHAR(20), Bankleitzahl2 VARCHAR(20), IBAN2 VARCHAR(34), SWIFT2 VARCHAR(11),
  Kontonummer3 VARCHAR(20), Bankleitzahl3 VARCHAR(20), IBAN3 VARCHAR(34), SWIFT3 VARCHAR(11),
  Kontonummer4 VARCHAR(20), Bankleitzahl4 VARCHAR(20), IBAN4 VARCHAR(34), SWIFT4 VARCHAR(11),
  Kontonummer5 VARCHAR(20), Bankleitzahl5 VARCHAR(20), IBAN5 VARCHAR(34), SWIFT5 VARCHAR(11));
CREATE TABLE IF NOT EXISTS Ansprechpartner (
  Kundennummer VARCHAR(20) NOT NULL, ID INT NOT NULL, Name VARCHAR(100), EMail VARCHAR(255), Inaktiv INT,
  PRIMARY KEY (Kundennummer, ID));
CREATE TABLE IF NOT EXISTS Lizenz (Feld1 VARCHAR(100));
CREATE TABLE IF NOT EXISTS Mitarbeiter (ID INT NOT NULL PRIMARY KEY, Name VARCHAR(100));
CREATE TABLE IF NOT EXISTS crm_email_eingangsserver (
  EingangsAccountID INT NOT NULL PRIMARY KEY, AccountBeschreibung VARCHAR(100), MitarbeiterID INT, Geloescht INT,
  AusgangsAccountID INT, VollName VARCHAR(100), EMailAdresse VARCHAR(255));
CREATE TABLE IF NOT EXISTS CRM_EMail (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, Datum DATETIME, UserID INT, kategorie VARCHAR(50), Assigned INT, public1 INT,
  geloescht INT, betreff VARCHAR(255), HTMLCode1 TEXT, Absender VARCHAR(255), HatAnhang INT, status1 INT, prioritaet INT,
  Empfangsbestaetigung INT, ausgangsaccountID INT);
CREATE TABLE IF NOT EXISTS CRM_EMail_Empfaenger (ID INT NOT NULL, geloescht INT, Adresse VARCHAR(255), Versandart INT);
CREATE TABLE IF NOT EXISTS CRM_EMail_Anhaenge (ID INT NOT NULL, geloescht INT, DateiPfad VARCHAR(500));
