-- 浙江水利安装.xdh: SQLite library for the Jet stand-in; 工料机1-3 = Safer("code,qty,...", mGetString_NMM) cut into 254-character pieces,
-- 一类/二类费用数据 = Safer(text, mGetString_JXKMM). Rebuild: sqlite3 "浙江水利安装.xdh" < "浙江水利安装.xdh.sql"
CREATE TABLE 定额库 (电算号 TEXT, 名称 TEXT, 工作内容 TEXT, 适用范围 TEXT, 单位 TEXT, 除数 TEXT, 取费类别 TEXT, 工料机1 TEXT, 工料机2 TEXT, 工料机3 TEXT, 章节 TEXT);
CREATE TABLE 章节说明 (章节 TEXT, 备注 TEXT);
CREATE TABLE 材料库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 预算价 TEXT, 补差价 TEXT, 限价 TEXT, 信息价 TEXT, 税率 TEXT, 原代码 TEXT, 其他 TEXT);
CREATE TABLE 机械库 (电算号 TEXT, 名称 TEXT, 规格 TEXT, 单位 TEXT, 一类费用数据 TEXT, 二类费用数据 TEXT, 类别 TEXT, 章节 TEXT, 原代码 TEXT);
CREATE TABLE 混凝土库 (电算号 TEXT, 混凝土类别 TEXT, 水泥类别 TEXT, 强度类别 TEXT, 级配类别 TEXT, 强度等级 TEXT, 单位 TEXT, 预算价 TEXT, 水灰比 TEXT, 工料机 TEXT);
INSERT INTO 定额库 VALUES ('01001', '混流式水轮机安装 转轮直径≤1m', '埋件及本体安装、调试', '混流式水轮机', '台', '1', '安装工程', '45981C565ED750785831FE3F753C816742F46AC583893595680D93B0AE65444217BFC92815DAC999ABE085EF2571081C', '', '', '1-1');
INSERT INTO 定额库 VALUES ('02001', '立式发电机安装 自重≤10t', '本体安装、调试', '立式发电机', '台', '1', '安装工程', '46AC2677C5F26DD0E356737E18AF373B3EFE34CEA4DCDCC19F2218601748851BB706CD671A40D68E88BB1F663A8F8223', '', '', '2-1');
INSERT INTO 定额库 VALUES ('07001', '平板焊接闸门安装', '闸门安装、试验', '平板焊接闸门', 't', '1', '安装工程', '2C4AABE4F93E0D59C593BD523A5C13D378EAA2667007B3E4F9DD6F94746F97CEC40C5B476EDDAA2F', '', '', '7-1');
INSERT INTO 定额库 VALUES ('08001', '卷扬式启闭机安装 自重≤5t', '本体安装、调试', '卷扬式启闭机', '台', '1', '安装工程', '899162633120229A5022746D3D88152EE6FC1BB08A2306CF2B8D6BFBE1136FDAAC288AC923036785F840ACE7CC20F6FF', '', '', '8-1');
INSERT INTO 章节说明 VALUES ('1-1', '本节为水轮机安装，按设备自重选用。');
INSERT INTO 章节说明 VALUES ('7-1', '本节闸门安装定额以闸门本体质量计。');
INSERT INTO 材料库 VALUES ('C0001', '人工', '', '工日', '85', '', '', '', '', '', '');
INSERT INTO 材料库 VALUES ('C0010', '其他材料费', '', '%', '', '', '', '', '', '', '');
INSERT INTO 材料库 VALUES ('C0160', '钢板', 'δ10', 't', '3000', '1200', '3000', '4200', '13', '', '');
INSERT INTO 材料库 VALUES ('C0161', '电焊条', '', 'kg', '6.5', '', '', '7.5', '13', '', '');
INSERT INTO 机械库 VALUES ('J0401', '汽车起重机', '8t', '台班', '145EDDDA6BD702DD3FB665B778308E0D6FC52C2AFDDEAE32', '14BE54EA5BC337F4A7B071A71F7D2D836AA4D9D83E460580', '起重机械', '起重机械', '');
