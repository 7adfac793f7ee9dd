-- 补充定额.xdh: SQLite library for the Jet stand-in; 工料机1-3 = Safer("code,qty,...", mGetString_NMM) cut into 254-character pieces,
-- 一类/二类费用数据 = Safer(text, mGetString_JXKMM). Rebuild: sqlite3 "补充定额.xdh" < "补充定额.xdh.sql"
CREATE TABLE 定额库 (电算号 TEXT, 名称 TEXT, 工作内容 TEXT, 适用范围 TEXT, 单位 TEXT, 除数 TEXT, 取费类别 TEXT, 工料机1 TEXT, 工料机2 TEXT, 工料机3 TEXT, 章节 TEXT);
CREATE TABLE 章节说明 (章节 TEXT, 备注 TEXT);
CREATE TABLE 材料库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 预算价 TEXT, 补差价 TEXT, 限价 TEXT, 信息价 TEXT, 税率 TEXT, 原代码 TEXT, 其他 TEXT);
CREATE TABLE 机械库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 一类费用数据 TEXT, 二类费用数据 TEXT, 类别 TEXT, 章节 TEXT, 原代码 TEXT);
CREATE TABLE 混凝土库 (电算号 TEXT, 混凝土类别 TEXT, 水泥类别 TEXT, 强度类别 TEXT, 级配类别 TEXT, 强度等级 TEXT, 单位 TEXT, 预算价 TEXT, 水灰比 TEXT, 工料机 TEXT);
INSERT INTO 材料库 VALUES ('C9001', '补充材料', '', 'm3', '100', '', '', '', '13', '', '');
