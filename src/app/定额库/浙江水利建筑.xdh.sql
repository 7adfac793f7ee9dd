-- 浙江水利建筑.xdh: SQLite library for the Jet stand-in; 工料机1-3 = Safer("code,qty,...", mGetString_NMM) cut into 254-character pieces,
-- 一类/二类费用数据 = Safer(text, mGetString_JXKMM). Rebuild: sqlite3 "浙江水利建筑.xdh" < "浙江水利建筑.xdh.sql"
CREATE TABLE 定额库 (电算号 TEXT, 名称 TEXT, 工作内容 TEXT, 适用范围 TEXT, 单位 TEXT, 除数 TEXT, 取费类别 TEXT, 工料机1 TEXT, 工料机2 TEXT, 工料机3 TEXT, 章节 TEXT);
CREATE TABLE 章节说明 (章节 TEXT, 备注 TEXT);
CREATE TABLE 材料库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 预算价 TEXT, 补差价 TEXT, 限价 TEXT, 信息价 TEXT, 税率 TEXT, 原代码 TEXT, 其他 TEXT);
CREATE TABLE 机械库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 一类费用数据 TEXT, 二类费用数据 TEXT, 类别 TEXT, 章节 TEXT, 原代码 TEXT);
CREATE TABLE 混凝土库 (电算号 TEXT, 混凝土类别 TEXT, 水泥类别 TEXT, 强度类别 TEXT, 级配类别 TEXT, 强度等级 TEXT, 单位 TEXT, 预算价 TEXT, 水灰比 TEXT, 工料机 TEXT);
INSERT INTO 定额库 VALUES ('10001', '人工挖一般土方 Ⅰ～Ⅱ类土', '挖松、就近堆放', '一般土方开挖', '100m3', '100', '土方工程', '3248E43D21CDFF870B58222961037650F4043BA99E70E412', '', '', '1-1');
INSERT INTO 定额库 VALUES ('10002', '人工挖一般土方 Ⅲ类土', '挖松、就近堆放', '一般土方开挖', '100m3', '100', '土方工程', '11F7B15B70C5C6A949DABC163C21AC38BD7F3FEFFAB1576C', '', '', '1-1');
INSERT INTO 定额库 VALUES ('40001', 'C20混凝土 墙', '冲毛、清洗、浇筑、振捣、养护', '现浇混凝土墙', '100m3', '100', '混凝土工程', 'FAD29428E0896461ED1746C3E2B2864EEC07B3E6F51F814DFA355EDC0608157DCC237958494FEAA9A315483F1C4E7AFB75010EC0313CE859', '', '', '4-1');
INSERT INTO 章节说明 VALUES ('1-1', '本节为人工挖一般土方。');
INSERT INTO 章节说明 VALUES ('4-1', '本节混凝土定额已包括材料损耗。');
INSERT INTO 材料库 VALUES ('C0001', '人工', '', '工日', '85', '', '', '', '', '', '');
INSERT INTO 材料库 VALUES ('C0010', '其他材料费', '', '%', '', '', '', '', '', '', '');
INSERT INTO 材料库 VALUES ('C0120', '水', '', 'm3', '1.2', '', '', '1.24', '3', '', '');
INSERT INTO 材料库 VALUES ('C0130', '水泥', '42.5', 't', '300', '150', '300', '480', '13', '', '');
INSERT INTO 材料库 VALUES ('C0131', '砂', '中砂', 'm3', '70', '', '70', '120', '3', '', '');
INSERT INTO 材料库 VALUES ('C0132', '碎石', '40mm', 'm3', '60', '', '60', '110', '3', '', '');
INSERT INTO 材料库 VALUES ('C0405', '碎石', '二级配', 'm3', '60', '', '60', '110', '3', '', '');
INSERT INTO 材料库 VALUES ('C0140', '柴油', '0#', 'kg', '6.5', '', '', '7.5', '13', '', '');
INSERT INTO 材料库 VALUES ('C0201', '混凝土', 'C20', 'm3', '230', '', '', '236.9', '3', '', '混凝土');
INSERT INTO 机械库 VALUES ('J0101', '混凝土搅拌机', '0.4m3', '台班', '437DF929B45FDE722BBE7942CA87D5A5D309678845DF09AE', 'FFDD1F01F4FC8CC08B97221C029E7C85A4A305969C1D1DF9', '混凝土机械', '混凝土机械', '');
INSERT INTO 机械库 VALUES ('J0201', '电动空压机', '9m3/min', '台班', '1AA26992C5D485C2D212A74D7B3C6794B221DEFB9C4E1A3A', '44ADB32FFF198B116E1110E167C6C51AFB944DA8CF983055', '空压机', '动力机械', '');
INSERT INTO 机械库 VALUES ('J0301', '离心水泵', '22kW', '台班', '23C649E554C245CDEA3F0952466670F2E0DCCA3C68F98333', '44ADB32FFF198B1134B8896EED87EDAA6BC7D67CCDB1402A', '水泵', '动力机械', '');
INSERT INTO 混凝土库 VALUES ('C0201', '纯混凝土', '42.5', 'C20', '二级配', 'C20', 'm3', '230', '0.55', 'C0130,0.289,1,C0131,0.49,1,C0405,0.81,1,C0120,0.15,1');
