// MES server stand-in for WeightDetection (not the real MES server): answers the calls that the client
// makes (shared/mes-server.md) from a SQLite database that seed.sql, beside this program, creates afresh
// at every start. Start: dotnet MesServer.dll [--urls http://127.0.0.1:5080] [--db file.db]
using System.Text.Encodings.Web;
using System.Text.Json;
using Microsoft.Data.Sqlite;

var builder = WebApplication.CreateBuilder(args);
if (string.IsNullOrEmpty(builder.Configuration["urls"])) builder.WebHost.UseUrls("http://127.0.0.1:5080");
builder.Logging.AddFilter("Microsoft.AspNetCore", LogLevel.Warning);
var app = builder.Build();
string home = AppContext.BaseDirectory;
string dbPath = app.Configuration["db"] ?? Path.Combine(Path.GetTempPath(), $"mes-server-{Environment.ProcessId}.db");
if (File.Exists(dbPath)) File.Delete(dbPath);
var db = new SqliteConnection("Data Source=" + dbPath);
db.Open();
Run(File.ReadAllText(Path.Combine(home, "seed.sql")));
app.Lifetime.ApplicationStopped.Register(() => { db.Dispose(); SqliteConnection.ClearAllPools(); File.Delete(dbPath); });
var json = new JsonSerializerOptions { Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping };
string Now() => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");

// ---- login, version, bills and their parts ----
On("/appapi/login", a =>
{
    var u = Rows("select userid as userId, login, password, username as userName, usercode as userCode, workid as workId, shortnumber as shortNumber, department from users where login = @p0", a("login")).FirstOrDefault();
    if (u == null || a("login") == "" || (string?)u["password"] != a("password")) return Err("用户名或密码错误");
    u.Remove("password");
    Run("update users set lastuuid = @p0, lastlogin = @p1 where login = @p2", a("uuid"), Now(), a("login"));
    return Ok(u);
});
On("/touch/getVersion", a => Scalar("select version from versions where apptype = @p0", a("apptype")) is string v ? Ok(v) : Err("未知的应用类型：" + a("apptype")));
On("/touch/queryBill", a =>
{
    string sql = "select * from bills where 1=1", q = a("query"), rev = a("reviewed");
    var ps = new List<object?> { q, a("cutCode"), rev };
    if (q != "") sql += " and (billcode like '%' || @p0 || '%' or dyeitem2code like '%' || @p0 || '%')";
    if (a("cutCode") != "") sql += " and dyeitem2code = @p1";
    // the finished list asks for 切割完成; any other stage asks for the bills not finished yet
    if (rev != "") sql += rev == "切割完成" ? " and reviewed = @p2" : " and reviewed <> '切割完成'";
    if (DateTime.TryParse(a("bDate"), out var b) && DateTime.TryParse(a("eDate"), out var e))
    {
        sql += " and date(billdate) between @p3 and @p4";
        ps.Add(b.ToString("yyyy-MM-dd")); ps.Add(e.ToString("yyyy-MM-dd"));
    }
    return Ok(Rows(sql + " order by billid", ps.ToArray()));
});
On("/touch/getBillDetail", a =>
{
    object? id = a("billid") is var s && s != "" && s != "0" ? s : Scalar("select billid from bills where dyeitem2code = @p0", a("cutCode"));
    if (Scalar("select count(*) from bills where billid = @p0", id) is not > 0L) return Err("工单不存在");
    return Ok(Rows("select * from billdetails where billid = @p0 order by billdetailid", id));
});
On("/touch/changeReviewed", a =>
{
    if (Run("update bills set reviewed = @p1, billstatus = @p1, cutcode = @p2, cutlength = @p3 where billid = @p0",
            a("id"), a("status"), a("cutCode"), double.TryParse(a("cutLength"), out var l) ? l : 0) == 0) return Err("工单不存在");
    Run("insert into bill_log(billid, status, cutcode, cutlength, logtime) values (@p0, @p1, @p2, @p3, @p4)", a("id"), a("status"), a("cutCode"), l, Now());
    return Ok(null, a("status") + "成功");
});

// ---- fabrics of a cutting bill ----
On("/appapi/saveBillStatus", a =>
{
    if (Scalar("select count(*) from bills where billid = @p0", a("billStatusId")) is not > 0L) return Err("工单不存在");
    if (Scalar("select count(*) from billstatus_details where processtype = @p0 and billstatusid = @p1 and billcode = @p2 and item3 = @p3",
            a("ProcessType"), a("billStatusId"), a("billCode"), a("item3")) is > 0L) return Err("已经扫描过了!请换下一单重新扫描");
    Run("insert into billstatus_details(processtype, billstatusid, billdetailid, billcode, pibusn, itembarcode, item1, item2, item3, viewcount, remark, terminalid, usercode, createdate) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)",
        a("ProcessType"), a("billStatusId"), a("billDetailId"), a("billCode"), a("pibusn"), a("itembarcode"), a("item1"), a("item2"), a("item3"),
        double.TryParse(a("viewCount"), out var m) ? m : 0, a("remark"), a("terminalId"), a("usercode"), Now());
    return Ok(Scalar("select last_insert_rowid()"), "保存成功");
});
On("/appapi/selectBillstatusDetailInfo", a =>
{
    var list = Rows("select id, pibusn, usercode as enduser, item1 as fabricid, item2 as batch, itembarcode as fabricpartcode, viewcount as meters, remark from billstatus_details where billstatusid = @p0 and (@p1 = '' or item1 = @p1) and (@p2 = '' or item3 = @p2) and (@p3 = '' or processtype = @p3) order by id",
        a("billStatusId"), a("item1"), a("cutNo"), a("billStatus"));
    return Ok(new { total = list.Count, list });
});
On("/appapi/delBillStatusDetail", a => Run("delete from billstatus_details where id = @p0", a("id")) > 0 ? Ok(null, "删除成功") : Err("面料记录不存在"));
On("/touch/parseGardaLiaCheck", a =>
    Rows("select itemName, batch, checkId, viewCount, ycount, itemcode, taskno, checkcode, remark, companyName, productName from fabrics where barcode = @p0", a("id").Trim()).FirstOrDefault() is { } f
        ? Ok(f) : Err("未找到面料条码：" + a("id")));

// ---- code counters ----
On("/touch/nextCode", a =>
{
    string name = a("codename");
    if (name == "") return Err("缺少编码名称");
    string next;
    if (Scalar("select value from counters where codename = @p0", name) is string cur)
        next = (long.Parse(cur) + 1).ToString().PadLeft(cur.Length, '0');
    else
        next = a("defVal") != "" ? a("defVal") : "1";
    Run("insert or replace into counters values (@p0, @p1)", name, next);
    return Ok(next);
});

// ---- weighing checks ----
On("/touch/saveCheck", a =>
{
    var d = JsonDocument.Parse(a("data")).RootElement;
    if (d.ValueKind == JsonValueKind.Array) d = d[0];
    var cols = Rows("select name from pragma_table_info('checks') where name not in ('id', 'createdate')").Select(r => (string)r["name"]!).ToHashSet();
    var vals = d.EnumerateObject().Where(p => cols.Contains(p.Name.ToLower()) && p.Value.ValueKind != JsonValueKind.Null)
        .ToDictionary(p => p.Name.ToLower(), p => p.Value.ValueKind == JsonValueKind.Number ? p.Value.GetDouble() : (object)p.Value.ToString());
    if (Scalar("select count(*) from billdetails where billdetailid = @p0", vals.GetValueOrDefault("billdetailid")) is not > 0L)
        return new { code = 1, msg = "零件明细不存在", success = "false", data = 0 };
    if (vals.GetValueOrDefault("checkdate") is not string cd || cd == "") vals["checkdate"] = Now();
    vals["createdate"] = Now();
    var keys = vals.Keys.ToList();
    Run($"insert into checks({string.Join(",", keys)}) values ({string.Join(",", keys.Select((k, i) => "@p" + i))})", keys.Select(k => vals[k]).ToArray());
    long id = (long)Scalar("select last_insert_rowid()")!;
    if (a("badpoint") != "")
        foreach (var b in JsonDocument.Parse(a("badpoint")).RootElement.EnumerateArray())
            Run("insert into badpoints(checkid, bugname, bugcount, bugposition, bugscore, checkcode, remark) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                id, Str(b, "bugname"), Str(b, "bugcount"), Str(b, "bugposition"), Str(b, "bugscore"), Str(b, "checkcode"), Str(b, "remark"));
    return new { code = 0, msg = "保存成功", success = "true", data = id };
});
On("/touch/queryCheckList", a => Ok(Rows("select id, billcode as billCode, billdetailid as billDetailId, itemid as itemId, batchid, checkcode as checkCode, oncount as onCount, cutcount as cutCount, checkcount as checkCount, patchcount as patchCount, patchcount2 as patchCount2, itemcount as itemCount, xishu, grade, jarno as jarNo, machineid as machineId, checkusercode as checkUsercode, remark, taskno as taskNo, checkdate as checkDate, createdate as createDate, item1, item2, item3, item4, item5, item6, item7, item8, item9, item10, item11, item12, item13, bagnumber, bagweight, bagremark, bagmachine, bagtime, codetype from checks where @p0 = '' or billcode = @p0 order by id desc", a("billcode"))));
On("/touch/delete", a =>
{
    if (Run("delete from checks where id = @p0", a("id")) == 0) return Err("标签不存在");
    Run("delete from badpoints where checkid = @p0", a("id"));
    return Ok(null, "删除成功");
});
On("/touch/finishByDetailid", a =>
{
    if (Run("update billdetails set status = '完成', finishdate = @p1 where billdetailid = @p0", a("billdetailid"), Now()) == 0) return Err("零件明细不存在");
    // the bill is done when all its parts are
    Run("update bills set billstatus = '检验完成' where billid = (select billid from billdetails where billdetailid = @p0) and not exists (select 1 from billdetails d where d.billid = bills.billid and d.status <> '完成')", a("billdetailid"));
    return Ok(a("billdetailid"), "完成成功");
});

// ---- SQL, print templates, product lines ----
On("/touch/execSQL", a =>
{
    using var cmd = Cmd(a("sql"));
    using var r = cmd.ExecuteReader();
    if (r.FieldCount == 0) return Ok(new List<object>(), r.RecordsAffected + "行受影响");
    return Ok(Read(r));
});
On("/touch/getItemPrintTemplate", a =>
    Rows("select id, filename as fileName, filetype as fileType, fkid as fkId, remark, createuser as createUser, createdate as createDate, workid as workId from templates where filetype = @p0 and (filetype <> 'item' or fkid = @p1) order by id limit 1",
        a("filetype") == "" ? "item" : a("filetype"), a("itemId")).FirstOrDefault() is { } t ? Ok(t) : Err("没有找到打印模板"));
app.MapMethods("/data/file/downloadBillfile", new[] { "GET", "POST" }, async (HttpContext c) =>
{
    var a = await Args(c);
    string? name;
    lock (db) name = Scalar("select filename from templates where id = @p0", a("id")) as string;
    string path = Path.Combine(home, "templates", Path.GetFileName(name ?? ""));
    return name != null && (a("filename") == "" || a("filename") == name) && File.Exists(path)
        ? Results.File(File.ReadAllBytes(path), "application/octet-stream", name) : Results.NotFound();
});
On("/touch/getCompanys2", a => Ok(Rows("select companyname as companyName, companytype as companyType from companys where @p0 = '' or companytype = @p0 order by id", a("CompanyType"))));

// ---- reports of frmReport ----
On("/touch/getReportCols", a => Report(a) is { } r ? Ok(new[] { JsonSerializer.Deserialize<JsonElement>((string)r["cols"]!) }, (string?)r["title"]) : Err("报表不存在"));
On("/touch/getReportSearch", a => Report(a) is { } r ? Ok(r["search"], (string?)r["title"]) : Err("报表不存在"));
On("/touch/getReportData", a =>
{
    if (Report(a) is not { } r) return Err("报表不存在");
    string sql = (string)r["sql"]! + " " + a("conditions");
    int size = int.TryParse(a("pageSize"), out var z) && z > 0 ? z : 20, page = int.TryParse(a("page"), out var p) && p > 0 ? p : 1;
    return new { code = "0", success = "true", total = Scalar($"select count(*) from ({sql})"), rows = Rows($"select * from ({sql}) limit @p0 offset @p1", size, (page - 1) * size) };
});

// ---- machine status and calls ----
On("/alm/getMachineStatus", a => Scalar("select status from machines where assetcode = @p0", a("assetCode")) is string s ? Ok(s) : Err("设备不存在：" + a("assetCode")));
On("/alm/changeMachineStatus", a =>
{
    if (Scalar("select count(*) from statuses where status = @p0", a("status")) is not > 0L) return Err("未知的设备状态：" + a("status"));
    if (Run("update machines set status = @p1, statustime = @p2 where assetcode = @p0", a("assetCode"), a("status"), Now()) == 0) return Err("设备不存在：" + a("assetCode"));
    Run("insert into machine_log(assetcode, status, logtime) values (@p0, @p1, @p2)", a("assetCode"), a("status"), Now());
    return Ok(null);
});
On("/alm/notifyCall", a =>
{
    if (Scalar("select phone from persons where name = @p0", a("personName")) is not string phone) return Err("未找到人员：" + a("personName"));
    if (Scalar("select count(*) from machines where assetcode = @p0", a("assetCode")) is not > 0L) return Err("设备不存在：" + a("assetCode"));
    Run("insert into calls(personname, phone, machinename, assetcode, calltime) values (@p0, @p1, @p2, @p3, @p4)",
        a("personName"), a("personPhone") != "" ? a("personPhone") : phone, a("machineName"), a("assetCode"), Now());
    return Ok(null);
});

// ---- shelf binds, returns, backflush tasks ----
string[] Boxes(string list) => list.Split(',', StringSplitOptions.RemoveEmptyEntries | StringSplitOptions.TrimEntries);
On("/mes/saveBind", a =>
{
    if (a("shelfNo") == "" || Boxes(a("boxList")).Length == 0 || a("productLine") == "") return Err("料架号、盒子条码和产线号不能为空");
    Run("insert into binds(taskno, bagnumber, bagmachine, boxlist, boxcount, bindtime) values (@p0, @p1, @p2, @p3, @p4, @p5)",
        a("taskNo"), a("shelfNo"), a("productLine"), a("boxList"), Boxes(a("boxList")).Length, Now());
    return Ok(null, "绑定成功");
});
On("/mes/getBindList", a => Ok(Rows("select id, taskno, bagnumber, bagmachine, boxcount, boxlist, bindtime, done from binds where (@p0 = '' or done = @p0) and (@p1 = '' or bagmachine = @p1) order by id", a("done"), a("bagmachine"))));
On("/mes/completeBind", a => Run("update binds set done = 1, donetime = @p1 where bagnumber = @p0 and done = 0", a("bagnumber"), Now()) > 0 ? Ok(null, "收料完成") : Err("没有待收料的料架：" + a("bagnumber")));
On("/mes/saveReturn", a =>
{
    var boxes = Boxes(a("boxList"));
    var qty = Boxes(a("oncountList")).Select(q => double.TryParse(q, out var v) ? v : double.NaN).ToArray();
    if (a("returnNo") == "" || boxes.Length == 0 || a("productLine") == "") return Err("料架号、盒子条码和产线号不能为空");
    if (qty.Length != boxes.Length || qty.Any(v => !(v > 0))) return Err("退回数量无效");
    Run("insert into returns(taskno, bagnumber, bagmachine, boxlist, oncountlist, boxcount, returnqty, remark, bindtime) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
        a("taskNo"), a("returnNo"), "TL-" + a("productLine"), a("boxList"), a("oncountList"), boxes.Length, qty.Sum(), a("remark"), Now());
    return Ok(null, "退回成功");
});
On("/mes/getReturnList", a => Ok(Rows("select id, taskno, bagnumber, bagmachine, boxcount, returnqty, remark, bindtime, done from returns where (@p0 = '' or done = @p0) and (@p1 = '' or bagmachine = @p1) order by id", a("done"), a("bagmachine"))));
On("/mes/completeReturn", a => Run("update returns set done = 1, donetime = @p1 where bagnumber = @p0 and done = 0", a("returnNo"), Now()) > 0 ? Ok(null, "退回完成") : Err("没有待完成的退回：" + a("returnNo")));
On("/mes/saveTask", a =>
{
    if (a("taskNo") == "" || a("material") == "" || a("productLine") == "") return Err("任务号、物料和产线号不能为空");
    Run("insert into tasks(taskno, productline, material, qty, callmaterial, createtime) values (@p0, @p1, @p2, @p3, @p4, @p5)",
        a("taskNo"), a("productLine"), a("material"), double.TryParse(a("qty"), out var q) ? q : 1, a("callMaterial") == "1" ? 1 : 0, Now());
    return Ok(null, "回冲成功");
});
On("/mes/getTaskList", a => Ok(Rows("select id, taskno, productline, material, qty, callmaterial, status, createtime from tasks where (@p0 <> '1' or date(createtime) = date('now', 'localtime')) and (@p1 = '' or status = @p1) order by id", a("today"), a("status"))));
On("/mes/completeTask", a => Run("update tasks set status = 1, donetime = @p1 where id = @p0", a("id"), Now()) > 0 ? Ok(null, "已完成") : Err("任务不存在"));
On("/mes/deleteTask", a => Run("delete from tasks where id = @p0", a("id")) > 0 ? Ok(null, "已删除") : Err("任务不存在"));

// ---- update files and the web login page ----
// the update of the version that versions offers: the update program stand-in (stubs/Updater)
app.MapGet("/check/{file}", (string file) =>
{
    string? version;
    lock (db) version = Scalar("select version from versions where apptype = @p0", "check3") as string;
    return file == $"检验终端3_update_{version}.exe" ? Results.File(Path.Combine(home, "Updater.exe"), "application/octet-stream") : Results.NotFound();
});
app.MapGet("/home/login", () => Results.Content("<!DOCTYPE html><html><head><meta charset=\"utf-8\"><title>MES</title></head><body>MES 服务器替身：设备维保 / 追溯记录的网页不在此替身中。</body></html>", "text/html; charset=utf-8"));

app.Run();

// ---- helpers ----
void On(string path, Func<Func<string, string>, object> handler) =>
    app.MapMethods(path, new[] { "GET", "POST" }, async (HttpContext c) =>
    {
        var a = await Args(c);
        try { lock (db) return Results.Json(handler(a), json); }
        catch (Exception ex) { return Results.Json(Err(ex.Message), json); }
    });

static async Task<Func<string, string>> Args(HttpContext c)
{
    var form = c.Request.HasFormContentType ? await c.Request.ReadFormAsync() : null;
    return k => form != null && form.TryGetValue(k, out var v) ? v.ToString() : c.Request.Query[k].ToString();
}

static object Ok(object? data, string? msg = "操作成功") => new Dictionary<string, object?> { ["code"] = "0", ["msg"] = msg, ["success"] = "true", ["data"] = data };
static object Err(string msg) => new { code = "1", msg, success = "false" };
static string? Str(JsonElement e, string name) => e.TryGetProperty(name, out var v) && v.ValueKind != JsonValueKind.Null ? v.ToString() : null;

Dictionary<string, object?>? Report(Func<string, string> a) => Rows("select * from reports where reportid = @p0", a("reportId")).FirstOrDefault();

SqliteCommand Cmd(string sql, params object?[] ps)
{
    var cmd = db.CreateCommand();
    cmd.CommandText = sql;
    for (int i = 0; i < ps.Length; i++) cmd.Parameters.AddWithValue("@p" + i, ps[i] ?? DBNull.Value);
    return cmd;
}

int Run(string sql, params object?[] ps) { using var cmd = Cmd(sql, ps); return cmd.ExecuteNonQuery(); }

object? Scalar(string sql, params object?[] ps) { using var cmd = Cmd(sql, ps); var v = cmd.ExecuteScalar(); return v is DBNull ? null : v; }

List<Dictionary<string, object?>> Rows(string sql, params object?[] ps) { using var cmd = Cmd(sql, ps); using var r = cmd.ExecuteReader(); return Read(r); }

static List<Dictionary<string, object?>> Read(SqliteDataReader r)
{
    var list = new List<Dictionary<string, object?>>();
    while (r.Read())
    {
        var row = new Dictionary<string, object?>();
        for (int i = 0; i < r.FieldCount; i++) row[r.GetName(i)] = r.IsDBNull(i) ? null : r.GetValue(i);
        list.Add(row);
    }
    return list;
}
