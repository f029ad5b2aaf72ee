-- dbLIM: the drawing/profile library database, schema and sample data.
-- The build (004_DORNERIO/tools/MakeDbLIM) runs this script into an SQLite file, install/Database/dbLIM.mdb,
-- which stands in for the Access file dbLIM.mdb and, through the SQL Server stand-in, for the
-- SQL Server database dbLIM (see stubs/DataSqlite/SqliteBridge.vb).
-- Columns are the ones the code reads and writes. Keys: ...IDP is a table's own key, ...IDF a
-- reference. Deleted/Published are 0/1 (0 where an insert leaves them out). Dates are stored as 'yyyy-MM-dd HH:mm:ss'.
-- Category 1 holds the internal drawings that the library dialogs leave out (CategoryIDF<>1).
-- Each category|subcategory pair with drawings has a DWG table [c|sD] and may have a BMP table
-- [c|sB] (DrawingID, CategoryID, SubCategoryID, blob); the DWG blobs below are stand-in drawings, the BMP blobs small placeholders.

CREATE TABLE tbAutoID (tablename text(50) PRIMARY KEY, [value] int);
INSERT INTO tbAutoID VALUES ('tbDrawingLibrary', 300);
INSERT INTO tbAutoID VALUES ('tbDrawingLibrary_PDF', 10);
INSERT INTO tbAutoID VALUES ('tbRegistration', 0);
INSERT INTO tbAutoID VALUES ('tbSupplierExclusion', 0);

CREATE TABLE tbCategory (CategoryIDP int PRIMARY KEY, CategoryName text(255), Remarks text(255), ICON image,
    Deleted tinyint DEFAULT 0, Published tinyint DEFAULT 0, LastUpdateDate datetime);
INSERT INTO tbCategory VALUES (1, 'System', 'interne Vorlagen', NULL, 0, 1, '2024-01-10 00:00:00');
INSERT INTO tbCategory VALUES (2, 'Stahlprofile', 'warmgewalzte Profile', NULL, 0, 1, '2024-01-15 00:00:00');
INSERT INTO tbCategory VALUES (3, 'Aluminiumprofile', 'Fassadenprofile', NULL, 0, 1, '2024-02-01 00:00:00');
INSERT INTO tbCategory VALUES (4, 'Schrauben', 'ohne Zeichnungen', NULL, 0, 1, '2024-02-01 00:00:00');
-- The frame designer's default category and system (clsFrame: Category 47, SubCategory 1144).
INSERT INTO tbCategory VALUES (47, 'Rahmenprofile', 'Rahmendesigner', NULL, 0, 1, '2024-02-15 00:00:00');

CREATE TABLE tbCategory_PDF (CategoryIDF int, PDFFileName text(255));
INSERT INTO tbCategory_PDF VALUES (2, 'Stahlbau.pdf');

CREATE TABLE tbSubCategory (SubCategoryIDP int PRIMARY KEY, Name text(255), Remarks text(255), CategoryIDF int,
    SubCategoryIDF int, Deleted tinyint DEFAULT 0, Published tinyint DEFAULT 0, LastUpdateDate datetime);
INSERT INTO tbSubCategory VALUES (10, 'Vorlagen', '', 1, 0, 0, 1, '2024-01-10 00:00:00');
INSERT INTO tbSubCategory VALUES (20, 'Träger', '', 2, 0, 0, 1, '2024-01-15 00:00:00');
INSERT INTO tbSubCategory VALUES (21, 'HEA', 'Breitflanschträger', 2, 20, 0, 1, '2024-01-15 00:00:00');
INSERT INTO tbSubCategory VALUES (22, 'IPE', 'Mittelbreite I-Träger', 2, 20, 0, 1, '2024-01-15 00:00:00');
INSERT INTO tbSubCategory VALUES (23, 'Winkel', 'gleichschenklig', 2, 0, 0, 1, '2024-01-20 00:00:00');
INSERT INTO tbSubCategory VALUES (30, 'Fassade', '', 3, 0, 0, 1, '2024-02-01 00:00:00');
INSERT INTO tbSubCategory VALUES (31, 'Pfosten', '', 3, 30, 0, 1, '2024-02-01 00:00:00');
INSERT INTO tbSubCategory VALUES (40, 'Sechskant', '', 4, 0, 0, 1, '2024-02-01 00:00:00');
INSERT INTO tbSubCategory VALUES (1144, 'Rahmen 50', 'Bautiefe 50', 47, 0, 0, 1, '2024-02-15 00:00:00');

CREATE TABLE tbDrawingLibrary (DrawingIDP int PRIMARY KEY, CategoryIDF int, SubCategoryIDF int, NameOfDrawing text(255),
    Remarks text(255), DrawingSize int, Deleted tinyint DEFAULT 0, Published tinyint DEFAULT 0, sortorder float, Extra1 text(255),
    extra2 text(255), LastUpdateDate datetime);
INSERT INTO tbDrawingLibrary VALUES (1, 1, 10, 'Rahmen.dwg', 'Zeichnungsrahmen A3', 20, 0, 1, 100, '', '', '2024-01-10 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (101, 2, 21, 'HEA100.dwg', '', 19, 0, 1, 10100, '', '', '2024-01-15 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (102, 2, 21, 'HEA120.dwg', '', 19, 0, 1, 10200, '', '', '2024-01-15 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (103, 2, 22, 'IPE100.dwg', '', 19, 0, 1, 10300, '', '', '2024-01-16 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (104, 2, 21, 'HEA140.dwg', 'zurückgezogen', 19, 1, 0, 10400, '', '', '2024-01-17 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (105, 2, 23, 'L50x5.dwg', 'noch nicht freigegeben', 18, 0, 0, 10500, '', '', '2024-01-20 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (201, 3, 31, 'P50x50.dwg', '', 19, 0, 1, 20100, '', '', '2024-02-01 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (202, 3, 31, 'RR60x40.dwg', '', 19, 0, 1, 20200, '', '', '2024-02-01 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (203, 47, 1144, 'RP50x60.dwg', '', 19, 0, 1, 20300, '', '', '2024-02-15 00:00:00');
INSERT INTO tbDrawingLibrary VALUES (204, 47, 1144, 'RP50x80.dwg', '', 19, 0, 1, 20400, '', '', '2024-02-15 00:00:00');

-- The profiles' parameters as the plug-in reads them (profile designer, frame, glazing, section): Param1 material
-- code (the layers <Param1>_EDGE, <Param1>_CENT ...), 2 line type (tbParamSubst: 1 = EDGE), 3 designation,
-- 4 width, 5 height, 6 weight kg/m, 7 Ix cm4, 8 the section's type code, 10 flange or wall thickness (text, read
-- with the German decimal comma; the glazing's profile top), 11 web thickness, 12 radius, 13 surface,
-- 14..16 W1..W3, 17/18 tab depth left/right (the glazing's rebate width), 19/20 glass engagement left/right,
-- 21 form (I beam, L angle, R rectangular tube; empty = VKT).
CREATE TABLE tbDrawingParameters (DrawingParametersIDP int PRIMARY KEY, DrawingLibraryIDF int, Param1 text(50),
    Param2 float, Param3 text(50), Param4 real, Param5 real, Param6 real, Param7 real, Param8 text(50),
    Param9 text(50), Param10 text(50), Param11 float, Param12 float, Param13 float, Param14 float,
    Param15 float, Param16 float, Param17 float, Param18 float, Param19 float, Param20 float,
    Param21 text(50), Param22 text(50), LastUpdateDate datetime);
INSERT INTO tbDrawingParameters VALUES (1001, 1, 'Rahmen', 3, '', 297, 420, 0, 0, 'DIN 476', '', '', 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, '', '', '2024-01-10 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1101, 101, 'ST', 1, 'HEA 100', 100, 96, 16.7, 349.2, '', '', '8', 5, 12, 0, 0, 0, 0, 0, 0, 0, 0, 'I', '', '2024-01-15 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1102, 102, 'ST', 1, 'HEA 120', 120, 114, 19.9, 606.2, '', '', '8', 5, 12, 0, 0, 0, 0, 0, 0, 0, 0, 'I', '', '2024-01-15 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1103, 103, 'ST', 1, 'IPE 100', 55, 100, 8.1, 171, '', '', '5,7', 4.1, 7, 0, 0, 0, 0, 0, 0, 0, 0, 'I', '', '2024-01-16 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1104, 104, 'ST', 1, 'HEA 140', 140, 133, 24.7, 1033, '', '', '8,5', 5.5, 12, 0, 0, 0, 0, 0, 0, 0, 0, 'I', '', '2024-01-17 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1105, 105, 'ST', 1, 'L 50x5', 50, 50, 3.77, 10.96, '', '', '5', 5, 7, 0, 0, 0, 0, 0, 0, 0, 0, 'L', '', '2024-01-20 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1201, 201, 'AL', 1, 'Pfosten 50x50x2', 50, 50, 1.2, 0, '', '', '2', 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 'R', '', '2024-02-01 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1202, 202, 'AL', 1, 'Rechteckrohr 60x40x2', 60, 40, 1.2, 0, '', '', '2', 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 'R', '', '2024-02-01 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1203, 203, 'AL', 1, 'Rahmenprofil 50x60x2', 50, 60, 1.14, 0, '', '', '2', 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 'R', '', '2024-02-15 00:00:00');
INSERT INTO tbDrawingParameters VALUES (1204, 204, 'AL', 1, 'Rahmenprofil 50x80x2', 50, 80, 1.36, 0, '', '', '2', 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 'R', '', '2024-02-15 00:00:00');

CREATE TABLE tbParameterDescriptionLang (descriptionIDP int PRIMARY KEY, drawingparameterIDF int, German text(255),
    English text(255), French text(255), Italian text(255), LastUpdateDate datetime);
INSERT INTO tbParameterDescriptionLang VALUES (5001, 1001, 'Zeichnungsrahmen', 'Drawing frame', 'Cadre de dessin', 'Cornice', '2024-01-10 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5101, 1101, 'Breitflanschträger HEA 100', 'Wide flange beam HEA 100', 'Poutrelle HEA 100', 'Trave HEA 100', '2024-01-15 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5102, 1102, 'Breitflanschträger HEA 120', 'Wide flange beam HEA 120', 'Poutrelle HEA 120', 'Trave HEA 120', '2024-01-15 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5103, 1103, 'I-Träger IPE 100', 'I-beam IPE 100', 'Poutrelle IPE 100', 'Trave IPE 100', '2024-01-16 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5104, 1104, 'Breitflanschträger HEA 140', 'Wide flange beam HEA 140', 'Poutrelle HEA 140', 'Trave HEA 140', '2024-01-17 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5105, 1105, 'Winkel L 50x5', 'Angle L 50x5', 'Cornière L 50x5', 'Angolare L 50x5', '2024-01-20 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5201, 1201, 'Fassadenpfosten 50x50', 'Mullion 50x50', 'Montant 50x50', 'Montante 50x50', '2024-02-01 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5202, 1202, 'Rechteckrohr 60x40x2', 'Rectangular tube 60x40x2', 'Tube rectangulaire 60x40x2', 'Tubo rettangolare 60x40x2', '2024-02-01 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5203, 1203, 'Rahmenprofil 50x60x2', 'Frame profile 50x60x2', 'Profilé de cadre 50x60x2', 'Profilo telaio 50x60x2', '2024-02-15 00:00:00');
INSERT INTO tbParameterDescriptionLang VALUES (5204, 1204, 'Rahmenprofil 50x80x2', 'Frame profile 50x80x2', 'Profilé de cadre 50x80x2', 'Profilo telaio 50x80x2', '2024-02-15 00:00:00');

CREATE TABLE tbDrawingLibrary_PDF (DrawingLibraryPDFIDP int PRIMARY KEY, DrawingLibraryIDF int, PDFFileName text(255),
    PageNumber smallint, BookMark text(255), Folder text(255), LastUpdateDate datetime);
INSERT INTO tbDrawingLibrary_PDF VALUES (1, 101, 'Stahlbau.pdf', 12, 'HEA', 'Kataloge', '2024-01-15 00:00:00');
INSERT INTO tbDrawingLibrary_PDF VALUES (2, 102, 'Stahlbau.pdf', 12, 'HEA', 'Kataloge', '2024-01-15 00:00:00');
INSERT INTO tbDrawingLibrary_PDF VALUES (3, 103, 'Stahlbau.pdf', 14, 'IPE', 'Kataloge', '2024-01-16 00:00:00');

CREATE TABLE tbPDFAlias (PDFAliasIDP int PRIMARY KEY, PDFFileName text(255), AliasName text(255), FileDate datetime,
    CRC32 text(50), Deleted tinyint DEFAULT 0, LastUpdateDate datetime, FileSize float);
INSERT INTO tbPDFAlias VALUES (1, 'Stahlbau.pdf', 'Stahlbau-Katalog', '2023-11-30 00:00:00', '3A5F9C21', 0, '2024-01-15 00:00:00', 1048576);

CREATE TABLE tbParamSubst (ParamNr smallint, ParamValue text(255), SubValue text(255), SV_German text(255),
    SV_French text(255), SV_Italian text(255), LastUpdateDate datetime, PRIMARY KEY (ParamNr, ParamValue, SubValue));
-- The profile designer's line type (Param2) 1: the material's edge layer (<Param1>_EDGE).
INSERT INTO tbParamSubst VALUES (2, '1', 'EDGE', 'EDGE', 'EDGE', 'EDGE', '2024-02-01 00:00:00');

CREATE TABLE tbParamLanguage (ParamNr smallint PRIMARY KEY, German text(255), English text(255), French text(255),
    Italian text(255));
INSERT INTO tbParamLanguage VALUES (1, 'Material', 'Material', 'Matériau', 'Materiale');
INSERT INTO tbParamLanguage VALUES (2, 'Linientyp', 'Line type', 'Type de ligne', 'Tipo di linea');
INSERT INTO tbParamLanguage VALUES (3, 'Bezeichnung', 'Designation', 'Désignation', 'Designazione');
INSERT INTO tbParamLanguage VALUES (4, 'Breite', 'Width', 'Largeur', 'Larghezza');
INSERT INTO tbParamLanguage VALUES (5, 'Höhe', 'Height', 'Hauteur', 'Altezza');

CREATE TABLE tbSupplierExclusion (FirstThreeNumbers int, SupplierNumbers text(255), LastUpdateDate datetime);
INSERT INTO tbSupplierExclusion VALUES (105, '101;102', '2024-01-15 00:00:00');

CREATE TABLE tbRegistration (RegistrationIDP int PRIMARY KEY, Type tinyint, Name text(255), Company text(255),
    Add1 text(255), Add2 text(255), City text(255), State text(255), PIN text(50), Country text(255), Tel text(50),
    Fax text(50), Email text(255), WWW text(255), Remarks text(255), ProductCode text(50), RegistrationDate datetime,
    InstallationDate text(50), NumberOfUsers smallint, ExpiryDate text(50), ComputerName text(255),
    ProcessorID text(255), WindowsSerialNumber text(255), LicenseCode text(255), Status tinyint,
    Subscription tinyint, LiveUpdatePDF tinyint, ApplicationMajor smallint, ApplicationMinor tinyint);

CREATE TABLE [nATION] (NatShort text(10) PRIMARY KEY, NatName text(255));
INSERT INTO [nATION] VALUES ('D', 'Deutschland');
INSERT INTO [nATION] VALUES ('A', 'Österreich');
INSERT INTO [nATION] VALUES ('CH', 'Schweiz');

CREATE TABLE [Zip-D] (ZIP text(10), City text(255), Region text(255), State text(10));
INSERT INTO [Zip-D] VALUES ('80331', 'München', 'Oberbayern', 'BY');
INSERT INTO [Zip-D] VALUES ('10115', 'Berlin', 'Berlin', 'BE');
INSERT INTO [Zip-D] VALUES ('70173', 'Stuttgart', 'Stuttgart', 'BW');
CREATE TABLE [Zip-A] (ZIP text(10), City text(255), Region text(255), State text(10));
INSERT INTO [Zip-A] VALUES ('1010', 'Wien', 'Wien', 'W');
INSERT INTO [Zip-A] VALUES ('5020', 'Salzburg', 'Salzburg', 'S');
CREATE TABLE [Zip-CH] (ZIP text(10), City text(255), Region text(255), State text(10));
INSERT INTO [Zip-CH] VALUES ('8001', 'Zürich', 'Zürich', 'ZH');

-- Drawing blobs: the DWG rows hold stand-in drawings (the ZWCAD stand-in's text format, stubs/zwcad/Drawing/DrawingFile.cs;
-- their comment line names the drawing), the BMP rows placeholders (the text 'BMP <name>').
CREATE TABLE [1|10D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image);
INSERT INTO [1|10D] VALUES (1, 1, 10, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG Rahmen.dwg: Zeichnungsrahmen A3 420 x 297 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=0,0;420,0;420,297;0,297
Polyline	layer=0	closed=1	vertices=20,10;410,10;410,287;20,287' AS BLOB));
CREATE TABLE [2|21D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image);
INSERT INTO [2|21D] VALUES (101, 2, 21, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG HEA100.dwg: HEA 100, h 96, b 100, s 5, t 8 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=-50,0;50,0;50,8;2.5,8;2.5,88;50,88;50,96;-50,96;-50,88;-2.5,88;-2.5,8;-50,8' AS BLOB));
INSERT INTO [2|21D] VALUES (102, 2, 21, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG HEA120.dwg: HEA 120, h 114, b 120, s 5, t 8 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=-60,0;60,0;60,8;2.5,8;2.5,106;60,106;60,114;-60,114;-60,106;-2.5,106;-2.5,8;-60,8' AS BLOB));
INSERT INTO [2|21D] VALUES (104, 2, 21, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG HEA140.dwg: HEA 140, h 133, b 140, s 5.5, t 8.5 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=-70,0;70,0;70,8.5;2.75,8.5;2.75,124.5;70,124.5;70,133;-70,133;-70,124.5;-2.75,124.5;-2.75,8.5;-70,8.5' AS BLOB));
CREATE TABLE [2|21B] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingBMP image);
INSERT INTO [2|21B] VALUES (101, 2, 21, CAST('BMP HEA100.dwg' AS BLOB));
INSERT INTO [2|21B] VALUES (102, 2, 21, CAST('BMP HEA120.dwg' AS BLOB));
CREATE TABLE [2|22D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image);
INSERT INTO [2|22D] VALUES (103, 2, 22, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG IPE100.dwg: IPE 100, h 100, b 55, s 4.1, t 5.7 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=-27.5,0;27.5,0;27.5,5.7;2.05,5.7;2.05,94.3;27.5,94.3;27.5,100;-27.5,100;-27.5,94.3;-2.05,94.3;-2.05,5.7;-27.5,5.7' AS BLOB));
CREATE TABLE [3|31D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image);
INSERT INTO [3|31D] VALUES (201, 3, 31, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG P50x50.dwg: Pfosten 50 x 50 x 2 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=0,0;50,0;50,50;0,50
Polyline	layer=0	closed=1	vertices=2,2;48,2;48,48;2,48' AS BLOB));
INSERT INTO [3|31D] VALUES (202, 3, 31, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG RR60x40.dwg: Rechteckrohr 60 x 40 x 2 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=0,0;60,0;60,40;0,40
Polyline	layer=0	closed=1	vertices=2,2;58,2;58,38;2,38' AS BLOB));
CREATE TABLE [47|1144D] (DrawingID int, CategoryID int, SubCategoryID int, BinaryDrawingDWG image);
INSERT INTO [47|1144D] VALUES (203, 47, 1144, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG RP50x60.dwg: Rahmenprofil 50 x 60 x 2 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=0,0;50,0;50,60;0,60
Polyline	layer=0	closed=1	vertices=2,2;48,2;48,58;2,58' AS BLOB));
INSERT INTO [47|1144D] VALUES (204, 47, 1144, CAST('ZWCAD-STANDIN-DRAWING 1
# DWG RP50x80.dwg: Rahmenprofil 50 x 80 x 2 (stand-in drawing data)
Polyline	layer=0	closed=1	vertices=0,0;50,0;50,80;0,80
Polyline	layer=0	closed=1	vertices=2,2;48,2;48,78;2,78' AS BLOB));
