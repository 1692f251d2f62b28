-- Online charge event database used by DeltaQDBApp (upload and download) and frmDeltaQDBDownload
-- (GetChargers). Sets up database, tables, procedure and the program's login on a MySQL or MariaDB
-- server and can be run again on a database that already has them:
--     mysql -uroot < TelneRio/OnlineDB.sql
-- The program's connection string is the MySQLConnectionString setting in src/App.config.

CREATE DATABASE IF NOT EXISTS telnerio;
USE telnerio;

-- The columns of the local ChargeEventTable (QuiQClubDataBase.CHARGE_EVENT_COLUMNS, same order),
-- plus the name of the computer that uploaded the row.
CREATE TABLE IF NOT EXISTS ChargeEventTable (
    HostName VARCHAR(255) NOT NULL,
    ChargerSN VARCHAR(255),
    EventNumber INT,
    EventType INT,
    DownloadTime DATETIME,
    AlgID INT,
    AlgVersion INT,
    ChargeStatusFinal INT,
    ChargeStatusCumulative INT,
    ChargeFaultsFinal INT,
    ChargeFaultsCumulative INT,
    ChargeExceptionsFinal INT,
    ChargeExceptionsCumulative INT,
    TerminationReason INT,
    BatteryVoltageFinal INT,
    InternalTempFinal INT,
    BatteryTempFinal INT,
    ChargeDurationSec INT,
    ChargeAH INT,
    TotChargeDurat10_Low INT,
    TotChargeDurat10_High INT,
    TotAH_Low INT,
    TotAH_High INT,
    TotNumCharges INT,
    TotCompleteCharges INT,
    TotCompleteEqCharges INT,
    TotTerminatedAlgDisable INT,
    TotTerminatedACFail INT,
    TotTerminatedExtDisable INT,
    TotTerminatedDCOutOfRange INT,
    TotMaintenanceCycle INT,
    TotExceptionACBrownout INT,
    TotExceptionACOutOfRange INT,
    TotExceptionUnderTemp INT,
    TotExceptionThermalCutback INT,
    TotExceptionThermalShutdown INT,
    TotFaultLowBatteryVoltage INT,
    TotFaultHighBatteryVoltage INT,
    TotFaultChargeTimeout INT,
    TotFaultOverTemp INT,
    TotFaultBatteryDefective INT,
    TotFaultQuiQInternal INT,
    TotFaultBatteryTemperature INT,
    nPerCellFactor INT,
    AppVer VARCHAR(255),
    INDEX ChargerSNIndex (ChargerSN, EventNumber),
    INDEX HostNameIndex (HostName)
);

-- The columns of the local SystemEventTable (QuiQClubDataBase.SYSTEM_EVENT_COLUMNS, same order),
-- plus the name of the computer that uploaded the row.
CREATE TABLE IF NOT EXISTS SystemEventTable (
    HostName VARCHAR(255) NOT NULL,
    ChargerSNSys VARCHAR(255),
    EventNumberSys INT,
    EventTypeSys INT,
    DownloadTime DATETIME,
    TmStampSysDate INT,
    TmStampSysTime INT,
    ChgEventNumberSys INT,
    AlgID INT,
    AlgVersion INT,
    BattCode VARCHAR(255),
    AppVer VARCHAR(255),
    INDEX ChargerSNSysIndex (ChargerSNSys, EventNumberSys),
    INDEX HostNameIndex (HostName)
);

-- Serial numbers of the chargers whose charge or system events the given computer uploaded, one per
-- row, sorted. The computer name is the one DeltaQDBApp stores in HostName
-- (UserDomainName & "_" & host name). The parameter is not named like the column, because inside a
-- procedure a parameter hides a column of the same name.
DROP PROCEDURE IF EXISTS GetChargers;
CREATE PROCEDURE GetChargers(IN pHostName VARCHAR(255))
    SELECT ChargerSN FROM ChargeEventTable WHERE HostName = pHostName
    UNION
    SELECT ChargerSNSys FROM SystemEventTable WHERE HostName = pHostName
    ORDER BY ChargerSN;

-- The program's login, from this machine only.
CREATE USER IF NOT EXISTS 'telnerio'@'localhost' IDENTIFIED BY 'telnerio';
CREATE USER IF NOT EXISTS 'telnerio'@'127.0.0.1' IDENTIFIED BY 'telnerio';
GRANT SELECT, INSERT, EXECUTE ON telnerio.* TO 'telnerio'@'localhost';
GRANT SELECT, INSERT, EXECUTE ON telnerio.* TO 'telnerio'@'127.0.0.1';
