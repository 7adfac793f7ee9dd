-- 电子招标\招标文件\a.mdb: template of the 电子招标 file (SQLite for the Jet stand-in). FrmMAIN 导出电子招标 copies it to the
-- chosen *.电子招标 file; DZBS_OUT_QZ binds Grid2/Grid1 to the two tables (columns by position: Grid column n = table column n),
-- fills them and saves them through OleDbCommandBuilder (hence the primary keys); drqd reads them back by name.
-- td_ManageNode, Grid2 columns 1-8: project id, node id, parent id, index code, order (GetDataSet sorts on it), code, name, type (1 root, 2 section).
-- td_BudgetNode, Grid1 columns 1-20 (xmqd/xz1 write 1-12, 19, 20; 13-18 are left empty); drqd reads buno_* by name.
-- Rebuild: sqlite3 a.mdb < a.mdb.sql
CREATE TABLE td_ManageNode (mano_ProjectID TEXT COLLATE NOCASE, mano_ManageNodeID TEXT COLLATE NOCASE PRIMARY KEY, mano_ParentID TEXT COLLATE NOCASE, mano_IdxCode TEXT COLLATE NOCASE, mano_Idx INT, mano_Code TEXT COLLATE NOCASE, mano_Name TEXT, mano_Type INT);
CREATE TABLE td_BudgetNode (buno_ProjectID TEXT COLLATE NOCASE, buno_ManageNodeID TEXT COLLATE NOCASE, buno_BudgetNodeID TEXT COLLATE NOCASE PRIMARY KEY, buno_ParentID TEXT COLLATE NOCASE, buno_IdxCode TEXT COLLATE NOCASE, buno_Code TEXT COLLATE NOCASE, buno_Idx TEXT, buno_StdCode TEXT COLLATE NOCASE, buno_Type INT, buno_Name TEXT, buno_Unit TEXT, buno_Amount TEXT, buno_Price DOUBLE, buno_EquPrice DOUBLE, buno_Total DOUBLE, buno_EquTotal DOUBLE, buno_BidPriceHyder DOUBLE, buno_EquPriceHyder DOUBLE, buno_JobIdentity TEXT, buno_Memo TEXT);
