-- Example shop for the README's run (loaded by stubs/host.sh when it creates the catalog Shop).
INSERT INTO FormatMaster (FormatID, FormatType) VALUES (1, 'COM1'), (2, 'LPT1'), (3, 'PNT1'), (4, 'PNT2'), (5, 'Default');
-- Kitchen: POS for .NET printer (211), paper cut, station drawer opened before bills (653).
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (1, 'Kitchen', 211, 0, 284, 1, 653);
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (2, 'Drawer1', 211, 0, 284, 0, 58);
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (3, 'Bar', 211, 0, 284, 0, 58);
-- DOS mode (212): Counter on COM1, Office raw on PNT1, Statement through PrintDocument (392) on PNT2.
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (4, 'Counter', 212, 1, 284, 0, 58);
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (5, 'Office', 212, 3, 284, 0, 58);
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (6, 'Statement', 212, 4, 392, 0, 58);
-- HTML (737) on the printer Html1.
INSERT INTO OPOSMaster (OPOSId, OPOSName, DriverType, DevicePort, PrintFormat, PCutPaperAfterPrint, OpenDrawer) VALUES (7, 'Html1', 737, 0, 284, 0, 58);
INSERT INTO StationMaster (StationID, StationName, CashDrawer, BCPrinterID) VALUES (1, 'Till1', 2, 1);
-- Zebra, the barcode printer of Till1, on COM1.
INSERT INTO BarcodePrinterMaster (BCPrinterID, BCPrinterName, PortID, StationID, isFixed) VALUES (1, 'Zebra', 1, 1, 0);
INSERT INTO Server (ServerName) VALUES ('Shop');
