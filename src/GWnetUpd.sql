-- Database of GWnetUpd: companies, licences, update log and available versions.
CREATE DATABASE IF NOT EXISTS gemwin_gemwin CHARACTER SET utf8mb4;
USE gemwin_gemwin;

CREATE TABLE IF NOT EXISTS empreses (
  EmpCodi varchar(20) NOT NULL PRIMARY KEY,
  EmpNom varchar(100) NOT NULL DEFAULT '',
  EmpActiu tinyint(1) NOT NULL DEFAULT 0,
  EmpActualitzable tinyint(1) NOT NULL DEFAULT 0,
  EmpCostos tinyint(1) NOT NULL DEFAULT 0,
  EmpCartera tinyint(1) NOT NULL DEFAULT 0,
  EmpAmortitzacions tinyint(1) NOT NULL DEFAULT 0,
  EmpSII tinyint(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS llicencies (
  LlicId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  LlicEmpresa varchar(20) NOT NULL,
  LlicUsuari varchar(20) NOT NULL,
  LlicPotActualitzar tinyint(1) NOT NULL DEFAULT 0,
  LlicVal varchar(50) NOT NULL DEFAULT '',
  LlicNet varchar(50) NOT NULL DEFAULT '',
  LlicUltVersio varchar(20) NOT NULL DEFAULT '',
  UNIQUE KEY (LlicEmpresa, LlicUsuari)
);

CREATE TABLE IF NOT EXISTS actualitzacions (
  ActId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ActActualitzador varchar(50) NOT NULL DEFAULT '',
  ActActualitzadorVersio varchar(20) NOT NULL DEFAULT '',
  ActDataHora datetime NULL,
  ActEmpCodi varchar(20) NOT NULL DEFAULT '',
  ActLlicUsuari varchar(20) NOT NULL DEFAULT '',
  ActObservacions varchar(255) NOT NULL DEFAULT '',
  ActPrograma varchar(20) NOT NULL DEFAULT '',
  ActResultat varchar(20) NOT NULL DEFAULT '',
  ActVersioDesc varchar(100) NOT NULL DEFAULT '',
  ActVersioAnt varchar(20) NOT NULL DEFAULT '',
  ActWinPc varchar(100) NOT NULL DEFAULT '',
  ActWinUser varchar(100) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS versions (
  VerId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  VerPrograma varchar(20) NOT NULL,
  VerVersio varchar(20) NOT NULL,
  VerZip varchar(100) NOT NULL,
  VerDisponible tinyint(1) NOT NULL DEFAULT 0
);

CREATE USER IF NOT EXISTS 'app_user'@'%' IDENTIFIED BY '<password>';
CREATE USER IF NOT EXISTS 'app_user'@'localhost' IDENTIFIED BY '<password>';
GRANT SELECT, INSERT, UPDATE ON gemwin_gemwin.* TO 'app_user'@'%';
GRANT SELECT, INSERT, UPDATE ON gemwin_gemwin.* TO 'app_user'@'localhost';
