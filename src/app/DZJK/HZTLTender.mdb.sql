-- DZJK\HZTLTender.mdb: 招标文件模板 (SQLite for the Jet stand-in). ZT_HZTLTender/HZTLImport/HZTLUpdateTender copy it to TEMP\Tender.mdb and write/read it.
-- Tables and columns are those the SQL and Fields("…") in ZT_HZTLTender.vb, ZT_HZTLImport.vb, ZT_HZTLUpdateTender.vb use.
-- Rebuild: sqlite3 HZTLTender.mdb < HZTLTender.mdb.sql
CREATE TABLE TenderFile (Area INT, FileSourceDJ TEXT, FileVersion TEXT);
CREATE TABLE td_Project (proj_ProjectID TEXT COLLATE NOCASE, proj_Area INT, proj_Type INT, proj_Code TEXT COLLATE NOCASE, proj_Name TEXT, Proj_WriteUnit TEXT, Proj_WriteManager TEXT, Proj_Writer TEXT, proj_WriteDate TEXT, Proj_Memo TEXT);
CREATE TABLE td_VerInfo (vein_ProjectID TEXT COLLATE NOCASE, vein_AreaID INT, vein_Budget INT, vein_Struct INT);
CREATE TABLE td_AuditPara (aupa_ParaName TEXT COLLATE NOCASE, aupa_ParaValue TEXT);
CREATE TABLE td_ManageNode (mano_ProjectID TEXT COLLATE NOCASE, mano_ManageNodeID TEXT COLLATE NOCASE, mano_ParentID TEXT COLLATE NOCASE, mano_IdxCode TEXT COLLATE NOCASE, mano_Code TEXT COLLATE NOCASE, mano_Name TEXT, mano_Type INT, mano_Count INT, mano_SpecType INT, mano_Budget INT, mano_Measures INT, mano_Other INT);
CREATE TABLE td_managecost (maco_managenodeid TEXT COLLATE NOCASE, maco_totalhyper DOUBLE, maco_totalunder DOUBLE);
CREATE TABLE td_BudgetNode (buno_ProjectID TEXT COLLATE NOCASE, buno_ManageNodeID TEXT COLLATE NOCASE, buno_BudgetNodeID TEXT COLLATE NOCASE, buno_ParentID TEXT COLLATE NOCASE, buno_IdxCode TEXT COLLATE NOCASE, buno_Idx TEXT, buno_Name TEXT, buno_Unit TEXT, buno_Amount TEXT, buno_Type INT, buno_Memo TEXT, buno_BidPriceHyder DOUBLE, buno_EquPriceHyder DOUBLE, buno_BudgetType INT, buno_Code TEXT COLLATE NOCASE);
CREATE TABLE td_MeasuresNode (meno_ProjectID TEXT COLLATE NOCASE, meno_ManageNodeID TEXT COLLATE NOCASE, meno_MeasuresNodeID TEXT COLLATE NOCASE, meno_ParentID TEXT COLLATE NOCASE, meno_IdxCode TEXT COLLATE NOCASE, meno_Idx TEXT, meno_Name TEXT, meno_Unit TEXT, meno_Amount TEXT, meno_Type INT, meno_Memo TEXT, meno_BidPriceHyder TEXT, meno_BidPriceUnder DOUBLE, meno_Code TEXT COLLATE NOCASE);
CREATE TABLE td_OtherNode (otno_ProjectID TEXT COLLATE NOCASE, otno_ManageNodeID TEXT COLLATE NOCASE, otno_OtherNodeID TEXT COLLATE NOCASE, otno_ParentID TEXT COLLATE NOCASE, otno_IdxCode TEXT COLLATE NOCASE, otno_Idx TEXT, otno_Name TEXT, otno_Unit TEXT, otno_Amount TEXT, otno_Memo TEXT, otno_Type INT, otno_PaySign INT, otno_Price DOUBLE, otno_Total DOUBLE);
CREATE TABLE td_CostSum (cosu_ProjectID TEXT COLLATE NOCASE, cosu_ManageNodeID TEXT COLLATE NOCASE, cosu_CostType INT, cosu_Name TEXT, cosu_Total DOUBLE);
CREATE TABLE td_BasicList (bali_ProjectID TEXT COLLATE NOCASE, bali_BasicListID TEXT COLLATE NOCASE, bali_Code TEXT COLLATE NOCASE, bali_Name TEXT, bali_Spec TEXT, bali_Unit TEXT, bali_Amount TEXT, bali_Price DOUBLE, bali_Type INT, bali_State INT, bali_IsBudget INT, bali_PriceHyder DOUBLE, bali_Memo TEXT);
-- One row: the export stamps Area/FileSourceDJ on it (UPDATE without INSERT), the import reads FileVersion.
INSERT INTO TenderFile (FileVersion) VALUES ('1.0');
