-- qdb.xdt: bill-item library (SQLite, read through the Jet stand-in by KZJ.ComboBox3/TreeView1). A row with an empty 编码 is a heading.
-- Rebuild: sqlite3 qdb.xdt < qdb.xdt.sql
CREATE TABLE 浙江水利建筑 (编码 TEXT, 名称 TEXT, 单位 TEXT, 项目特征 TEXT, 工作内容 TEXT, 计算规则 TEXT);
CREATE TABLE 浙江水利安装 (编码 TEXT, 名称 TEXT, 单位 TEXT, 项目特征 TEXT, 工作内容 TEXT, 计算规则 TEXT);
CREATE TABLE 部颁水利建筑 (编码 TEXT, 名称 TEXT, 单位 TEXT, 项目特征 TEXT, 工作内容 TEXT, 计算规则 TEXT);
CREATE TABLE 部颁水利安装 (编码 TEXT, 名称 TEXT, 单位 TEXT, 项目特征 TEXT, 工作内容 TEXT, 计算规则 TEXT);
INSERT INTO 浙江水利建筑 VALUES ('', '土方开挖工程', '', '', '', '');
INSERT INTO 浙江水利建筑 VALUES ('500101001', '场地平整', 'm2', '1.土类级别
2.弃土运距', '1.测量放线
2.场地平整', '按招标设计图示场地平整面积计量');
INSERT INTO 浙江水利建筑 VALUES ('500101002', '一般土方开挖', 'm3', '1.土类级别
2.运距', '1.测量放线
2.土方开挖
3.运输', '按招标设计图示轮廓尺寸计算的有效自然方体积计量');
INSERT INTO 浙江水利建筑 VALUES ('', '混凝土工程', '', '', '', '');
INSERT INTO 浙江水利建筑 VALUES ('500109001', '普通混凝土', 'm3', '1.部位及类型
2.强度等级', '1.混凝土拌和、运输、浇筑
2.养护', '按招标设计图示尺寸计算的有效实体方体积计量');
INSERT INTO 浙江水利安装 VALUES ('', '机电设备安装工程', '', '', '', '');
INSERT INTO 浙江水利安装 VALUES ('500201001', '水轮机设备安装', '台', '1.型号、规格
2.质量', '1.埋件及本体安装
2.调试', '按招标设计图示的数量计量');
INSERT INTO 浙江水利安装 VALUES ('', '金属结构设备安装工程', '', '', '', '');
INSERT INTO 浙江水利安装 VALUES ('500202005', '闸门设备安装', 't', '1.型式、规格
2.质量', '1.闸门安装
2.试验', '按招标设计图示尺寸计算的闸门本体质量计量');
INSERT INTO 部颁水利建筑 VALUES ('', '土方开挖工程', '', '', '', '');
INSERT INTO 部颁水利建筑 VALUES ('500101004', '沟槽土方开挖', 'm3', '1.土类级别
2.沟槽断面', '1.测量放线
2.土方开挖
3.运输', '按招标设计图示轮廓尺寸计算的有效自然方体积计量');
INSERT INTO 部颁水利建筑 VALUES ('', '混凝土工程', '', '', '', '');
INSERT INTO 部颁水利建筑 VALUES ('500109001', '普通混凝土', 'm3', '1.部位及类型
2.强度等级', '1.混凝土拌和、运输、浇筑
2.养护', '按招标设计图示尺寸计算的有效实体方体积计量');
INSERT INTO 部颁水利安装 VALUES ('', '机电设备安装工程', '', '', '', '');
INSERT INTO 部颁水利安装 VALUES ('500201005', '发电机设备安装', '台', '1.型号、规格
2.质量', '1.本体安装
2.调试', '按招标设计图示的数量计量');
INSERT INTO 部颁水利安装 VALUES ('', '金属结构设备安装工程', '', '', '', '');
INSERT INTO 部颁水利安装 VALUES ('500202003', '卷扬式启闭机设备安装', '台', '1.型号、规格
2.质量', '1.本体安装
2.调试', '按招标设计图示的数量计量');
