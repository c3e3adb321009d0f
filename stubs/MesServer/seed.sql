-- Schema and seed data of the MES server stand-in (stubs/MesServer, not the real MES server).
-- Program.cs runs this file into a fresh SQLite database at every start.
-- Users (login / password): admin / admin123, op01 / 1111, qc01 / 2222
-- Cutting bills: WO-C001 (program P1001), WO-C002 (P1002); inspection bills: WO-Q001 (K2001), WO-Q002 (K2002)
-- Fabric barcodes (parseGardaLiaCheck): FAB-0001 .. FAB-0004; asset code CUT-01 (status 空闲);
-- persons 班组长, 机修; product lines 产线1..产线3; print templates 检验标签.grf, 切割标签.grf (品名ID 9001); version check3 = 1.0.6
-- (update check/检验终端3_update_<version>.exe: the stubs/Updater stand-in); report 2002; counter TK.

create table users(userid integer primary key, login text unique, password text, username text, usercode text,
  workid integer not null default 0, shortnumber text, department text, lastuuid text, lastlogin text);
insert into users(login, password, username, usercode, workid, shortnumber, department) values
  ('admin', 'admin123', '管理员', 'admin', 1, 'S001', '信息部'),
  ('op01', '1111', '裁床操作员', 'op01', 1, 'S101', '裁剪车间'),
  ('qc01', '2222', '称重检验员', 'qc01', 1, 'S201', '质检部');

create table versions(apptype text primary key, version text);
insert into versions values ('check3', '1.0.6');

-- billtype 1 = cutting, 2 = inspection (weighing); reviewed holds the stage set by changeReviewed
create table bills(billid integer primary key, billcode text unique, billtype integer not null default 1,
  dyeitemid integer not null default 0, dyeitem2code text, dyeitemname text, dyeitemspec text, dyeitemweight text,
  dyeitemtemper text, expgoodscount real not null default 0, companyname text, remark text, dyeremark text,
  billstatus text default '', reviewed text default '', cutcode text, cutlength real not null default 0,
  billdate text default (datetime('now', 'localtime')));
insert into bills(billid, billcode, billtype, dyeitemid, dyeitem2code, dyeitemname, dyeitemspec, dyeitemweight, dyeitemtemper, expgoodscount, companyname) values
  (101, 'WO-C001', 1, 11, 'P1001', '座椅面套', 'FAB-A01', '20', '激光切割', 3, 'P1001'),
  (102, 'WO-C002', 1, 12, 'P1002', '头枕面套', 'FAB-B02', '30', '刀切', 2, 'P1002'),
  (201, 'WO-Q001', 2, 21, 'K2001', '座椅面套裁片', 'FAB-A01', '20', '称重检验', 1, 'K2001'),
  (202, 'WO-Q002', 2, 22, 'K2002', '头枕面套裁片', 'FAB-B02', '30', '称重检验', 1, 'K2002');

-- item1 box net weight, item2 part weight, item3 tolerance, itemothername box weight (kg)
create table billdetails(billdetailid integer primary key, billid integer, itemid integer not null default 0,
  itemcode text, itemname text, itemspec text, viewcount real not null default 0, viewweight real not null default 0,
  item1 text, item2 text, item3 text, item4 text, itemothername text, remark text, status text default '', finishdate text);
insert into billdetails(billdetailid, billid, itemid, itemcode, itemname, itemspec, viewcount, item1, item2, item3, itemothername) values
  (1011, 101, 1001, 'PT-A1', '前片', 'P1001-1', 40, '2.5', '0.125', '0.05', '0.5'),
  (1012, 101, 1002, 'PT-A2', '后片', 'P1001-2', 40, '3.2', '0.16', '0.05', '0.5'),
  (1021, 102, 1003, 'PT-B1', '头枕片', 'P1002-1', 60, '1.8', '0.06', '0.03', '0.4'),
  (2011, 201, 1001, 'PT-A1', '前片', 'K2001-1', 20, '2.5', '0.125', '0.05', '0.5'),
  (2012, 201, 1002, 'PT-A2', '后片', 'K2001-2', 20, '3.2', '0.16', '0.05', '0.5'),
  (2021, 202, 1003, 'PT-B1', '头枕片', 'K2002-1', 30, '1.8', '0.06', '0.03', '0.4');

create table bill_log(id integer primary key, billid integer, status text, cutcode text, cutlength real, usercode text, logtime text);

-- fabrics saved to a bill (saveBillStatus)
create table billstatus_details(id integer primary key, processtype text, billstatusid integer, billdetailid integer,
  billcode text, pibusn text, itembarcode text, item1 text, item2 text, item3 text, viewcount real not null default 0,
  remark text, terminalid text, usercode text, createdate text);

-- fabric barcodes of the supplier's inspection (parseGardaLiaCheck): CheckInfo fields
create table fabrics(barcode text primary key, itemName text, batch text, checkId text, viewCount text, ycount text,
  itemcode text, taskno text, checkcode text, remark text, companyName text, productName text);
insert into fabrics values
  ('FAB-0001', '汽车座椅面料', 'B240501', 'GC0001', '120', '35.5', 'FAB-A01', 'B240501', 'GC0001', 'FAB-0001', '嘉达利亚', '座椅面料'),
  ('FAB-0002', '汽车座椅面料', 'B240501', 'GC0002', '118', '34.0', 'FAB-A01', 'B240501', 'GC0002', 'FAB-0002', '嘉达利亚', '座椅面料'),
  ('FAB-0003', '头枕面料', 'B240502', 'GC0003', '100', '28.2', 'FAB-B02', 'B240502', 'GC0003', 'FAB-0003', '嘉达利亚', '头枕面料'),
  ('FAB-0004', '头枕面料', 'B240502', 'GC0004', '96', '27.5', 'FAB-B02', 'B240502', 'GC0004', 'FAB-0004', '嘉达利亚', '头枕面料');

create table counters(codename text primary key, value text);
insert into counters values ('TK', '0000');

-- weighing checks (saveCheck) and their bad points
create table checks(id integer primary key, billdetailid integer, itemid integer, batchid integer, billcode text, checkcode text,
  oncount real not null default 0, cutcount real not null default 0, checkcount real, patchcount real, patchcount2 real,
  itemcount real, xishu real, grade text, jarno text, machineid text, checkusercode text, remark text, taskno text,
  checkdate text, createdate text, item1 text, item2 text, item3 text, item4 text, item5 text, item6 text, item7 text,
  item8 text, item9 text, item10 text, item11 text, item12 text, item13 text, bagnumber text, bagweight text,
  bagremark text, bagmachine text, bagtime text, codetype text);
create table badpoints(id integer primary key, checkid integer, bugname text, bugcount text, bugposition text,
  bugscore text, checkcode text, remark text);

-- print templates; the files are in templates/ beside the server
create table templates(id integer primary key, filename text, filetype text, fkid text, remark text, createuser text,
  createdate text default (datetime('now', 'localtime')), workid text);
insert into templates(id, filename, filetype, fkid, remark, createuser) values
  (1, '检验标签.grf', 'company', '', '公司默认标签', 'admin'),
  (2, '检验标签.grf', 'item', '1001', '前片标签', 'admin'),
  (3, '切割标签.grf', 'item', '9001', '裁床面料标签', 'admin');

create table companys(id integer primary key, companyname text, companytype text);
insert into companys(companyname, companytype) values ('产线1', '3'), ('产线2', '3'), ('产线3', '3'), ('嘉达利亚', '1');

-- reports of frmReport: columns (JSON), search spec ("label|sql with ? and *|type;..."), SQL that conditions follow
create table reports(reportid text primary key, title text, cols text, search text, sql text);
insert into reports values ('2002', '工单列表',
  '[{"field":"id","title":"编号","width":90,"align":"left","sortable":true},{"field":"billtypename","title":"类型","width":60,"align":"center","sortable":true},{"field":"billcode","title":"工单号","width":120,"align":"left","sortable":true},{"field":"dyeitem2code","title":"程序号","width":100,"align":"left","sortable":true},{"field":"dyeitemname","title":"项目名称","width":0,"align":"left","sortable":true},{"field":"dyeitemspec","title":"规格","width":100,"align":"left","sortable":false},{"field":"reviewed","title":"状态","width":90,"align":"center","sortable":true},{"field":"billdate","title":"日期","width":150,"align":"center","sortable":true}]',
  '工单号|billcode like ''%?%''|text;程序号|dyeitem2code like ''%?%''|text;日期|date(billdate) between ''?'' and ''*''|date',
  'select * from (select case billtype when 1 then ''cut'' else ''check'' end || billid as id, case billtype when 1 then ''切割'' else ''检验'' end as billtypename, billcode, dyeitem2code, dyeitemname, dyeitemspec, reviewed, billdate from bills) t where 1=1');

-- machine status (andon) and person calls
create table statuses(status text primary key);
insert into statuses values ('空闲'), ('关闭'), ('停机'), ('生产开始'), ('生产结束'), ('休息开始'), ('休息结束'), ('维修开始'), ('维修结束');
create table machines(assetcode text primary key, machinename text, status text, statustime text);
insert into machines values ('CUT-01', '裁床1号', '空闲', datetime('now', 'localtime'));
create table machine_log(id integer primary key, assetcode text, status text, logtime text);
create table persons(name text primary key, phone text, duty text);
insert into persons values ('班组长', '13800000001', '班组长'), ('机修', '13800000002', '设备维修');
create table calls(id integer primary key, personname text, phone text, machinename text, assetcode text, calltime text);

-- shelf binds, returns and backflush tasks (frmBindShelf)
create table binds(id integer primary key, taskno text, bagnumber text, bagmachine text, boxlist text, boxcount integer,
  bindtime text, done integer not null default 0, donetime text);
create table returns(id integer primary key, taskno text, bagnumber text, bagmachine text, boxlist text, oncountlist text,
  boxcount integer, returnqty real, remark text, bindtime text, done integer not null default 0, donetime text);
create table tasks(id integer primary key, taskno text, productline text, material text, qty real, callmaterial integer,
  status integer not null default 0, createtime text, donetime text);
