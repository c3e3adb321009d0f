/*
 * Static helper for a desktop inspection-and-labeling client that shares one configuration object,
 * the login session and a set of HTTP wrappers across all forms. Configuration comes from data.txt
 * through getDataEntity, and every endpoint URL is built from its MesApiUrl, so it must be loaded
 * before any wrapper runs. Each wrapper posts a urlencoded form with WebClient, decodes the reply
 * as UTF-8 and binds it with Json.NET to one of the nested response classes. Only
 * CallApiWithHeaders, AsyncRequestWebAPI and GetCompanys2Json copy the session fields set by
 * SetCurrentUserInfo into sessionId/workid headers; SaveCheck sends a fixed workid of 0 and the
 * rest send none. Most wrappers log failures through WriteLog and return an error response instead
 * of throwing, and the class also covers axis.ini access, the update check and .grf report
 * printing whose detail rows come back through ExecSql.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// Every member is static, so configuration and session values are process-wide and shared by
    /// every form; WriteLog's lock is the only synchronization in the class.
    /// </summary>
    class PublicClass
    {
        /// <summary>
        /// Win32 INI reader: copies the value, or def when the section or key is absent, into
        /// retVal, truncated to size characters, and returns the number of characters copied.
        /// ReadIni is its only caller.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

        /// <summary>
        /// Win32 INI writer: creates the file, section or key as needed and returns false on
        /// failure. WriteIni is its only caller.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32.dll")]
        private static extern bool WritePrivateProfileString(string section, string key, string val, string filePath);
       
        /// <summary>
        /// Shape of data.txt. getDataEntity replaces the whole object from the file and
        /// updateDataTxt writes it all back, so a property added here is persisted on the next
        /// save. Keys missing from the JSON keep their defaults (null, 0 or false).
        /// </summary>
        public  class data
        {
            public string COM { get; set; }
            public string InputMode { get; set; }
            public string InputSet { get; set; }
            
            // 陈段通道
            public string CHENCOM { get; set; }
            public string CHENInputMode { get; set; }
            public string CHENInputSet { get; set; }
            // 条码通道
            public string BARCODECOM { get; set; }
            public string BARCODEInputMode { get; set; }
            public string BARCODEInputSet { get; set; }

            public double biliA { get; set; }
            public double biliB { get; set; }
            /// <summary>
            /// Base URL that every wrapper prefixes to its endpoint path. Most wrappers append
            /// paths that start with '/' directly; only GetCompanys2Json trims a trailing slash
            /// first.
            /// </summary>
            public string MesApiUrl { get; set; }
            /// <summary>
            /// Sent as companyname by QueryBill, as machineid by copyBillStatus (empty string when
            /// null), and as machineName by CallPerson, which substitutes Environment.MachineName
            /// when it is null.
            /// </summary>
            public string MachineName { get; set; }
            public string ProductLine { get; set; }
            public string BindProductLine { get; set; }
            public string FactoryCodePrefix { get; set; }
            /// <summary>
            /// Sent as assetCode by CallPerson, which falls back to its resolved machine name when
            /// this is null.
            /// </summary>
            public string AssetCode { get; set; }
            public List<string> Blemishs { get; set; }
            /// <summary>
            /// PrintBill reads this on every print: true opens a preview, false prints directly.
            /// </summary>
            public bool Prview { get; set; }
            public bool AutoBatch { get; set; }
            public string PrintTemplateName { get; set; }
            public bool RememberPassword { get; set; }
            public string LastUser { get; set; }
            public string LastPassword { get; set; }
            public int ItemPrintQty { get; set; }
            // 呼叫人员（逗号分隔）
            public string CallPersons { get; set; }
            public List<CallPersonItem> CallPersonItems { get; set; }
            public string CallPersonButtonColor { get; set; }
            public string CallPersonButtonHoverColor { get; set; }
            // 设备状态配置（逗号分隔）：空闲状态、初始状态、停机状态及其颜色
            public string IdleDeviceStatuses { get; set; }
            public List<DeviceStatusGroupItem> DeviceStatusGroups { get; set; }
            public string InitialDeviceStatus { get; set; }
            public string StoppedDeviceStatus { get; set; }
            public string StoppedStatusColor { get; set; }
            public int RefreshInterval { get; set; }
        }

        /// <summary>
        /// 查询开单响应
        /// </summary>
        public class QueryBillResponse
        {
            /// <summary>
            /// Json.NET matches these property names to the reply's keys case-insensitively, so
            /// msg, code, data and success bind whatever casing the server uses. QueryBill's catch
            /// block fills code with "1" and msg with the exception text.
            /// </summary>
            public string msg { get; set; }
            public string code { get; set; }
            public List<BillData> data { get; set; }
            /// <summary>
            /// Kept as a string, while PrintTemplateResponse declares the same key as bool.
            /// </summary>
            public string success { get; set; }
        }

        /// <summary>
        /// 查询开单单据
        /// </summary>
        public class BillData
        {
            public int dyeitemid { get; set; }
            public double expgoodscount { get; set; }
            public string dyeitem2code { get; set; }
            public string dyeitemname { get; set; }
            public string remark { get; set; }
            public string dyeitemweight { get; set; }
            public string dyeitemtemper { get; set; }
            public int billtype { get; set; }
            public string companyname { get; set; }
            /// <summary>
            /// Bound as an int, while GetBillDetail and ChangeBillStatus take a bill id as long.
            /// </summary>
            public int billid { get; set; }
            public string dyeitemspec { get; set; }
            public string billcode { get; set; }
            public string dyeremark { get; set; }
            public string billstatus { get; set; }
            public string reviewed { get; set; }
        }

        /// <summary>
        /// 获取开单明细响应
        /// </summary>
        public class BillDetailResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public List<BillDetailItem> data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 开单明细项
        /// </summary>
        public class BillDetailItem
        {
            /// <summary>
            /// The amounts in this class are decimal and non-nullable. A JSON null or a non-numeric
            /// value in one of them fails the whole deserialization, and GetBillDetail then returns
            /// its code "1" response carrying the exception text.
            /// </summary>
            public decimal viewweight { get; set; }
            public string itemname { get; set; }
            public decimal inctaxunitprice { get; set; }
            public string remark { get; set; }
            public string productionjarno { get; set; }
            public decimal taxpercent { get; set; }
            public int itemid { get; set; }
            public string itemspec { get; set; }
            public string itemcode { get; set; }
            public string backitem1 { get; set; }
            public string productionsn { get; set; }
            public string productioncolor { get; set; }
            public string itemweight { get; set; }
            public int billdetailid { get; set; }
            public string itemwidth { get; set; }
            public decimal viewcount { get; set; }
            public string item2 { get; set; }
            public string item1 { get; set; }
            public string itemothername { get; set; }
            public string item3 { get; set; }
            public string item4 { get; set; }
        }

        /// <summary>
        /// 保存检验请求
        /// </summary>
        public class SaveCheckRequest
        {
            /// <summary>
            /// SaveCheck does not post this wrapper. It serializes one CheckData into a form field
            /// named data and the BadPoint list into a separate badpoint field.
            /// </summary>
            public List<CheckData> data { get; set; }
            public List<BadPoint> badpoint { get; set; }
        }

        /// <summary>
        /// 检验数据
        /// </summary>
        public class CheckData
        {
            /// <summary>
            /// SaveCheck serializes this object with Json.NET's default settings. Property names go
            /// out exactly as declared (billDetailid, checkCode, oncount ...) and unset strings are
            /// sent as null.
            /// </summary>
            public int id { get; set; }
            public int billDetailid { get; set; }
            public int itemid { get; set; }
            public int batchid { get; set; }
            public string billCode { get; set; }
            public string checkCode { get; set; }
            public double oncount { get; set; }
            public double cutcount { get; set; }
            public double checkcount { get; set; }
            public double patchcount { get; set; }
            public double patchcount2 { get; set; }
            public double itemcount { get; set; }
            public double xishu { get; set; }
            public string grade { get; set; }
            public string jarno { get; set; }
            public string machineid { get; set; }
            public string checkusercode { get; set; }
            public string remark { get; set; }
            public string taskNo { get; set; }
            /// <summary>
            /// Dates travel as plain strings. No format is applied in this class, so whatever text
            /// the caller puts here reaches the server unchanged.
            /// </summary>
            public string checkdate { get; set; }
            public string createdate { get; set; }
            public string item1 { get; set; }
            public string item2 { get; set; }
            public string item3 { get; set; }
            public string item4 { get; set; }
            public string item5 { get; set; }
            public string item6 { get; set; }
            public string item7 { get; set; }
            public string item8 { get; set; }
            public string item9 { get; set; }
            public string item10 { get; set; }
            public string item11 { get; set; }
            public string item12 { get; set; }
            public string item13 { get; set; }
            public string bagnumber { get; set; }
            public string bagweight { get; set; }
            public string bagremark { get; set; }
            public string bagmachine { get; set; }
            public string bagtime { get; set; }
            public string codetype { get; set; } // 标签类型：面料/辅料/外发
        }

        /// <summary>
        /// 疵点
        /// </summary>
        public class BadPoint
        {
            /// <summary>
            /// Posted only by SaveCheck, serialized as a list under the badpoint field, and only
            /// when the list is non-empty.
            /// </summary>
            public int id { get; set; }
            public int checkid { get; set; }
            public string bugname { get; set; }
            public string bugcount { get; set; }
            public string bugposition { get; set; }
            public string bugscore { get; set; }
            public string checkcode { get; set; }
            public string remark { get; set; }
        }

        /// <summary>
        /// 保存检验响应
        /// </summary>
        public class SaveCheckResponse
        {
            public string msg { get; set; }
            /// <summary>
            /// Unlike the other responses, code and data are ints here, which is why SaveCheck's
            /// catch block sets the numeric 1.
            /// </summary>
            public int code { get; set; }
            public int data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 完成请求响应
        /// </summary>
        public class FinishResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public string data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 删除响应
        /// </summary>
        public class DeleteResponse
        {
            /// <summary>
            /// Has no success field, so callers can judge the outcome only by code and msg.
            /// </summary>
            public string msg { get; set; }
            public string code { get; set; }
            public string data { get; set; }
        }

        /// <summary>
        /// 已打印标签记录
        /// </summary>
        public class PrintedLabel
        {
            /// <summary>
            /// Bound from queryCheckList. camelCase names such as onCount and billDetailId match
            /// the server keys because Json.NET matching is case-insensitive. The numeric-looking
            /// fields declared as string accept either JSON numbers or text.
            /// </summary>
            public string item2 { get; set; }
            public string patchCount2 { get; set; }
            public string item1 { get; set; }
            public string remark { get; set; }
            public string item13 { get; set; }
            public string item12 { get; set; }
            public string item11 { get; set; }
            public string item10 { get; set; }
            /// <summary>
            /// cutCount and onCount are the only decimals in this class. A JSON null for either
            /// fails binding of the whole list, and QueryCheckList then returns its code "1"
            /// response.
            /// </summary>
            public decimal cutCount { get; set; }
            public string itemCount2 { get; set; }
            public string taskNo { get; set; }
            public string patchCount { get; set; }
            public int id { get; set; }
            public decimal onCount { get; set; }
            public string createDate { get; set; }
            public string bagtime { get; set; }
            public string xishu { get; set; }
            public string checkCount { get; set; }
            public string billCode { get; set; }
            public string bagmachine { get; set; }
            public string checkDate { get; set; }
            public string batchid { get; set; }
            public string bagnumber { get; set; }
            public string workId { get; set; }
            public string checkCode { get; set; }
            public string itemCount { get; set; }
            public string checkUsercode { get; set; }
            public string itemId { get; set; }
            public string machineId { get; set; }
            public string codetype { get; set; }
            public string grade { get; set; }
            public string bagweight { get; set; }
            public string item8 { get; set; }
            public string bagremark { get; set; }
            public string item7 { get; set; }
            public string billDetailId { get; set; }
            public string item9 { get; set; }
            public string item4 { get; set; }
            public string item3 { get; set; }
            public string item6 { get; set; }
            public string jarNo { get; set; }
            public string item5 { get; set; }
        }

        /// <summary>
        /// 查询检验列表响应
        /// </summary>
        public class QueryCheckListResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public List<PrintedLabel> data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 登录响应
        /// </summary>
        public class LoginResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public LoginUserData data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 登录用户数据
        /// </summary>
        public class LoginUserData
        {
            public string roles { get; set; }
            public int departmentId { get; set; }
            public string isoperator { get; set; }
            public string login { get; set; }
            public string linkMan { get; set; }
            public string userCode { get; set; }
            public bool conpanyPerson { get; set; }
            public string password { get; set; }
            public string sysNames { get; set; }
            /// <summary>
            /// id is text while userId and workId are ints. SetCurrentUserInfo takes its work id as
            /// a string, so this int has to be converted before it can be stored in CurrentWorkId.
            /// </summary>
            public string id { get; set; }
            public string isstop { get; set; }
            public string department { get; set; }
            public UserOther userOther { get; set; }
            public string email { get; set; }
            public string authcorpId { get; set; }
            public string workcode { get; set; }
            public string sex { get; set; }
            public string userName { get; set; }
            public string workName { get; set; }
            public int userId { get; set; }
            public int workId { get; set; }
            public string inTime { get; set; }
            public string shortNumber { get; set; }
            public string roleIds { get; set; }
            public string userCount { get; set; }
            public string phone { get; set; }
            public string name { get; set; }
            public string permanentCode { get; set; }
            public string moNumber { get; set; }
            public string issystem { get; set; }
            public string outTime { get; set; }
        }

        /// <summary>
        /// 用户其他信息
        /// </summary>
        public class UserOther
        {
            public string birthday { get; set; }
            public string item2 { get; set; }
            public string item1 { get; set; }
            /// <summary>
            /// userduty/userDuty, phonenumber/phoneNumber and mobilephone/mobilePhone differ only
            /// in case. Json.NET fills the property whose name matches a key exactly, so each pair
            /// can hold separate values.
            /// </summary>
            public string userduty { get; set; }
            public string weixinID { get; set; }
            public string phonenumber { get; set; }
            public string adress { get; set; }
            public string storerooms { get; set; }
            public string remark { get; set; }
            /// <summary>
            /// Typed as object so any JSON shape binds. Objects and arrays arrive as JObject/JArray
            /// and primitives as plain CLR values.
            /// </summary>
            public object pic { get; set; }
            public decimal yewuyuancommission { get; set; }
            public string mobilephone { get; set; }
            public string userDuty { get; set; }
            public string email { get; set; }
            public decimal hehuorencommission { get; set; }
            public string sex { get; set; }
            public decimal usermoney { get; set; }
            public int userId { get; set; }
            public string phoneNumber { get; set; }
            public string mobilePhone { get; set; }
            public decimal kefucommission { get; set; }
            public string item4 { get; set; }
            public string item3 { get; set; }
            public string cid { get; set; }
            public string item5 { get; set; }
        }

        /// <summary>
        /// 下一个编码响应（nextCode / nextPibuCode）
        /// </summary>
        public class NextCodeResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            /// <summary>
            /// The generated code as text. NextCode and NextPibuCode both return this type and fill
            /// code "1" with the exception message on failure.
            /// </summary>
            public string data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// getItemPrintTemplate 响应
        /// </summary>
        public class PrintTemplateResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            /// <summary>
            /// Declared as bool here, unlike the string success of the other responses.
            /// </summary>
            public bool success { get; set; }
            public PrintTemplateData data { get; set; }
        }

        /// <summary>
        /// 打印模板数据
        /// </summary>
        public class PrintTemplateData
        {
            public string fileName { get; set; }
            public string billFile { get; set; }
            public string remark { get; set; }
            public string createUser { get; set; }
            public int id { get; set; }
            public string fileType { get; set; }
            public string workId { get; set; }
            /// <summary>
            /// Nullable, so a null or missing date binds without error. It is the only DateTime in
            /// the file; every other date field is a string.
            /// </summary>
            public DateTime? createDate { get; set; }
            public string fkId { get; set; }
        }

        /// <summary>
        /// 可直接打印的字段结构
        /// </summary>
        public class ReportDetailResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public string success { get; set; }
            public ReportDetailData data { get; set; }
        }

        public class ReportDetailData
        {
            public int id { get; set; }
            // 对应打印模板字段
            public string 卡号 { get; set; }
            public string 公司 { get; set; }
            public string 品名 { get; set; }
            public string 规格 { get; set; }
            public string 卷号 { get; set; }
            public string 缸号 { get; set; }
            public string 等级 { get; set; }
            public string 机号 { get; set; }
            public string 单位 { get; set; }
            /// <summary>
            /// 长度 and 裁剪 are the only numeric fields here, both decimal; the other fields are text.
            /// </summary>
            public decimal 长度 { get; set; }
            public decimal 裁剪 { get; set; }
            public string 颜色 { get; set; }
            public string 克重 { get; set; }
            public string 备注 { get; set; }
            public string 门幅 { get; set; }
            public string 订单号 { get; set; }
            public string 款号 { get; set; }
            public string 包号 { get; set; }
        }

        /// <summary>
        /// 已打印瑕疵明细
        /// </summary>
        public class PrintedBlemishList
        {
            public int PrintedId { get; set; }
            public string BlemishName { get; set; }
            public int Count { get; set; }
        }

        // 面料信息响应
        public class FabricInfoResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public FabricInfoData data { get; set; }
            public string success { get; set; }
        }

        // 面料数据容器
        public class FabricInfoData
        {
            /// <summary>
            /// The server's count. It is not checked against list.Count in this class.
            /// </summary>
            public int total { get; set; }
            public List<FabricInfo> list { get; set; }
        }

        // 单个面料详情
        public class FabricInfo
        {
            public string pibusn { get; set; }
            public string enduser { get; set; }
            public string fabricid { get; set; }
            public string batch { get; set; }
            public string fabricpartcode { get; set; }
            public int id { get; set; }
            public decimal meters { get; set; }
            public string remark { get; set; }
        }
        
        /// <summary>
        /// 解析面料编码响应
        /// </summary>
        public class ParseGardaLiaCheckResponse
        {
            public string msg { get; set; }
            public string code { get; set; }
            public CheckInfo data { get; set; }
            public string success { get; set; }
        }

        /// <summary>
        /// 检查信息
        /// </summary>
        public class CheckInfo
        {
            public string itemName { get; set; }
            public string batch { get; set; }
            /// <summary>
            /// Every field here is a string, counts such as viewCount and ycount included, so any
            /// numeric conversion is left to the caller.
            /// </summary>
            public string checkId { get; set; }
            public string viewCount { get; set; }
            public string ycount { get; set; }
            public string itemcode { get; set; }
            public string taskno { get; set; }
            public string checkcode { get; set; }
            public string remark { get; set; }
            public string companyName { get; set; }
            public string productName { get; set; }
        }
        
        /// <summary>
        /// Process-wide configuration. It starts as an empty object, so MesApiUrl is null until
        /// getDataEntity replaces it. If data.txt holds only the JSON literal null, getDataEntity
        /// sets this to null; GetCompanys2Json checks for that, and the wrappers that don't fail
        /// into their own catch blocks.
        /// </summary>
        public static data dataEntity = new data();
        // 在PublicClass类中存储当前用户信息
        public static string CurrentSessionId { get; set; }
        public static string CurrentWorkId { get; set; }
        public static string CurrentUsercode { get; set; }
        public static string CurrentUserName { get; set; }
        
        // 设置登录用户信息
        public static void SetCurrentUserInfo(string sessionId, string workId, string usercode, string username)
        {
            // Stores the four values as given, without validation. Requests that add session
            // headers pick them up from their next call onward.
            CurrentSessionId = sessionId;
            CurrentWorkId = workId;
            CurrentUsercode = usercode;
            CurrentUserName = username;
        }
        
        // 清除用户信息
        public static void ClearCurrentUserInfo()
        {
            // With all four reset to null, CallApiWithHeaders and AsyncRequestWebAPI send neither
            // sessionId nor workid, and GetCompanys2Json falls back to workid 0.
            CurrentSessionId = null;
            CurrentWorkId = null;
            CurrentUsercode = null;
            CurrentUserName = null;
        }
        
        // 统一的API调用方法，自动添加Header
        public static string CallApiWithHeaders(string url, NameValueCollection postData)
        {
            // Unlike most wrappers, this rethrows after logging. DeleteStatusDetail,
            // ChangeBillStatus and SaveBillStatus therefore receive the exception in their own
            // catch blocks and log it a second time under their own message.
            try
            {
                using (WebClient client = new WebClient())
                {
                    // UploadValues accepts only this content type and throws for any other value
                    // set on the client.
                    client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                    
                    // 添加sessionId Header
                    if (!string.IsNullOrEmpty(CurrentSessionId))
                    {
                        client.Headers["sessionId"] = CurrentSessionId;
                    }
                    
                    // 添加workid Header
                    if (!string.IsNullOrEmpty(CurrentWorkId))
                    {
                        client.Headers["workid"] = CurrentWorkId;
                    }

                    // The body is decoded as UTF-8 regardless of any charset the server declares.
                    byte[] responseBytes = client.UploadValues(url, postData);
                    return Encoding.UTF8.GetString(responseBytes);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "API调用失败: " + ex.Message);
                // A bare throw keeps the original stack trace for the caller's catch block.
                throw;
            }
        }

        /// <summary>
        /// 获取产线列表（用于批次切换后重新选择产线）
        /// 优先调用 GET getCompanys2?CompanyType=xxx，失败时回退到 POST
        /// </summary>
        public static string GetCompanys2Json(string companyType = "3")
        {
            // Unlike the other wrappers, a missing base URL or the failure of both requests throws
            // to the caller instead of returning an error object.
            if (dataEntity == null || string.IsNullOrWhiteSpace(dataEntity.MesApiUrl))
                throw new InvalidOperationException("MesApiUrl 未配置");
            // Trimming the trailing slash stops '/touch/...' from producing '//'. With the default
            // companyType "3", the GET URL becomes <base>/touch/getCompanys2?CompanyType=3.
            string baseUrl = dataEntity.MesApiUrl.TrimEnd('/');
            string url = baseUrl + "/touch/getCompanys2?CompanyType=" + Uri.EscapeDataString(companyType);
            string postUrl = baseUrl + "/touch/getCompanys2";
            // The same parameter is prepared as a form body for the POST fallback.
            var postData = new NameValueCollection { { "CompanyType", companyType } };
            using (WebClient client = new WebClient())
            {
                // This Encoding controls how DownloadString decodes the GET reply; the POST reply
                // is decoded explicitly below.
                client.Encoding = Encoding.UTF8;
                client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                // workid falls back to "0" here, whereas CallApiWithHeaders leaves the header out
                // when the value is empty.
                client.Headers["workid"] = string.IsNullOrEmpty(CurrentWorkId) ? "0" : CurrentWorkId;
                if (!string.IsNullOrEmpty(CurrentSessionId)) client.Headers["sessionId"] = CurrentSessionId;

                // 优先 GET（URL 参数）
                try
                {
                    WriteLog("INFO", "请求产线列表 GET: " + url);
                    // Any exception from the GET, including an HTTP error status raised as
                    // WebException, triggers the POST. A GET that succeeds but carries an error
                    // payload is returned as it is.
                    return client.DownloadString(url);
                }
                catch (Exception exGet)
                {
                    WriteLog("WARN", "GET产线失败: " + exGet.Message + "，尝试POST");
                    // 回退到 POST
                    WriteLog("INFO", "请求产线列表 POST: " + postUrl);
                    // This method does not catch an exception from the POST, so it propagates to
                    // the caller.
                    byte[] resp = client.UploadValues(postUrl, postData);
                    return Encoding.UTF8.GetString(resp);
                }
            }
        }

        /// <summary>
        /// 解析 getCompanys2 返回的 JSON，提取 companyName 列表（按返回顺序去重）
        /// </summary>
        public static List<string> ParseCompanys2Names(string json)
        {
            // Accepts either a bare array or an object whose data or list property is an array.
            // Blank input, or an object with neither property, gives an empty list; malformed JSON
            // throws from Json.NET.
            var names = new List<string>();
            if (string.IsNullOrWhiteSpace(json)) return names;
            JArray items = null;
            string trimmed = json.Trim();
            if (trimmed.StartsWith("["))
                items = JsonConvert.DeserializeObject<JArray>(trimmed);
            else
            {
                var root = JsonConvert.DeserializeObject<JObject>(trimmed);
                // data is tried before list. If data exists but is not an array, the as-cast
                // yields null and list is tried next.
                items = root?["data"] as JArray ?? root?["list"] as JArray;
            }
            if (items == null) return names;
            foreach (JToken it in items)
            {
                // JObject key lookup is case-sensitive, hence the four spellings tried in order.
                // The first key present wins even when its value is empty or JSON null:
                // {companyName:"", companyShortName:"A"} yields "", which is then skipped.
                string name = it["companyName"]?.ToString()
                              ?? it["companyname"]?.ToString()
                              ?? it["companyShortName"]?.ToString()
                              ?? it["companyshortname"]?.ToString()
                              ?? "";
                // Keeps the first-seen order while dropping repeats: names A, B, A become [A, B].
                if (!string.IsNullOrEmpty(name) && !names.Contains(name)) names.Add(name);
            }
            return names;
        }

        /// <summary>
        /// 获取data.txt配置，将Json转换成entity
        /// </summary>
        public static bool getDataEntity()
        {
            // Reads data.txt from the process's current working directory, not from the executable
            // folder used for logs, axis.ini and templates.
            try
            {
                string dataStr = File.ReadAllText(Directory.GetCurrentDirectory() + "\\" + "data.txt", Encoding.UTF8);
                // On success the whole entity is replaced, so values set in memory before the call
                // are discarded. If reading or parsing throws, dataEntity keeps its previous value
                // and false is returned.
                dataEntity = JsonConvert.DeserializeObject<data>(dataStr);
                return true;
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "getDataList error:" + ex.Message);
            }
            return false;
        }

        /// <summary>
        /// 设置data.txt
        /// </summary>
        public static void updateDataTxt()
        {
            // Serializes the whole current entity, indented. There is no error handling, so an I/O
            // failure propagates to the caller.
            var dataJson = JsonConvert.SerializeObject(dataEntity, Formatting.Indented);
            var path = Directory.GetCurrentDirectory() + "\\" + "data.txt";
            // UTF8Encoding(false) writes no byte-order mark; getDataEntity's UTF-8 read accepts
            // the file with or without one.
            File.WriteAllText(path, dataJson, new System.Text.UTF8Encoding(false));
        }
        
        /// <summary>
        /// Held by WriteLog so concurrent callers, such as the Task.Run body in AsyncRequestWebAPI,
        /// never append to the same file at once.
        /// </summary>
        static Object locker = new object();

        /// <summary>
        /// 用于写日志
        /// </summary>
        /// <param name="documentName">日志文件名</param>
        /// <param name="msg">待写入日志</param>
        public static void WriteLog(string documentName, string msg)
        {
            lock (locker)
            {
                string logFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log");
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }

                // The first argument is used as a level (ERROR, WARN, INFO in this class) and
                // becomes the file-name prefix. For example, an ERROR call lands in
                // Log\ERROR@<yyyy-MM-dd>.txt, with a new file each day.
                string filePath = Path.Combine(logFolder, documentName + "@" + DateTime.Today.ToString("yyyy-MM-dd") + ".txt");
                // Appends in UTF-16 (Encoding.Unicode). StreamWriter writes the preamble only when
                // the file is new, so each daily file stays in one encoding.
                StreamWriter sw = new StreamWriter(filePath, true, Encoding.Unicode);
                sw.WriteLine(DateTime.Now.ToString("HH:mm:ss") + "\t" + msg);
                sw.Close();
                sw.Dispose();
            }
        }

        #region INI文件操作方法
        /// <summary>
        /// 读取axis.ini文件指定section和key的值
        /// </summary>
        /// <param name="section">配置节名称</param>
        /// <param name="key">配置项键名</param>
        /// <param name="defaultValue">默认值</param>
        /// <returns>返回配置值</returns>
        public static string ReadIni(string section, string key, string defaultValue = "")
        {
            // axis.ini is resolved against the executable's folder. A missing file returns
            // defaultValue without calling Win32 at all.
            try
            {
                string iniPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "axis.ini");
                if (!File.Exists(iniPath))
                {
                    return defaultValue;
                }

                // The buffer holds 1024 characters including the terminator, so longer values come
                // back truncated to 1023.
                StringBuilder sb = new StringBuilder(1024);
                // The character count returned is unused. A missing key still yields defaultValue
                // because it is passed as the def argument.
                int result = GetPrivateProfileString(section, key, defaultValue, sb, sb.Capacity, iniPath);
                return sb.ToString();
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "ReadAxisIni error: " + ex.Message);
                return defaultValue;
            }
        }

        /// <summary>
        /// 写入axis.ini文件
        /// </summary>
        /// <param name="section">配置节名称</param>
        /// <param name="key">配置项键名</param>
        /// <param name="value">配置值</param>
        /// <returns>是否写入成功</returns>
        public static bool WriteIni(string section, string key, string value)
        {
            try
            {
                // Unlike ReadIni there is no existence check, because Win32 creates axis.ini if
                // needed. A false result is returned without logging; only exceptions are logged.
                string iniPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "axis.ini");
                bool result = WritePrivateProfileString(section, key, value, iniPath);
                return result;
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "WriteAxisIni error: " + ex.Message);
                return false;
            }
        }

        #endregion

        /// <summary>
        /// 删除加工单据明细
        /// </summary>
        /// <param name="id">明细ID</param>
        /// <returns>删除结果</returns>

        public static DeleteResponse DeleteStatusDetail(int id)
        {
            try
            {
                // Goes through CallApiWithHeaders, so this /appapi call carries the session
                // headers, unlike DeleteLabel's /touch/delete.
                string apiUrl = dataEntity.MesApiUrl + "/appapi/delBillStatusDetail";

                // 删除加工单据
                var postData = new NameValueCollection
                {
                    { "id", id.ToString() }
                };
                
                // 使用统一方法，自动添加header
                string result = CallApiWithHeaders(apiUrl, postData);
                return JsonConvert.DeserializeObject<DeleteResponse>(result);
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "DeleteLabel error: " + ex.Message);
                // The fallback has code "1", the exception text in msg and no data.
                return new DeleteResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 查询开单
        /// </summary>
        /// <param name="billCode">布票单号（留空查所有）</param>
        /// <param name="bDate">开始日期 yyyy-MM-dd</param>
        /// <param name="eDate">结束日期 yyyy-MM-dd</param>
        /// <param name="reviewed">状态类型</param>
        /// <param name="cutCode">切片单号</param>
        /// <returns>查询结果</returns>
        public static QueryBillResponse QueryBill(string billCode, string bDate, string eDate, string reviewed, string cutCode)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // companyname comes from configuration rather than a parameter, so every query
                    // carries the configured MachineName.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/queryBill";
                    var postData = new NameValueCollection
                    {
                        { "query", billCode },
                        { "reviewed", reviewed },
                        { "cutCode", cutCode },
                        { "companyname", dataEntity.MachineName },
                        { "bDate", bDate },
                        { "eDate", eDate }
                    };

                    // No session headers are added; this is a plain urlencoded POST, and the reply
                    // is decoded as UTF-8.
                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<QueryBillResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "QueryBill error: " + ex.Message);
                return new QueryBillResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 检查油胶使用情况
        /// </summary>
        /// <param name="billtype">单据类型</param>
        /// <param name="billdetailid">明细ID</param>
        /// <returns>返回检查结果</returns>
        public static ResultResponse getBillStatusFill(string billtype,string billdetailid)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Both ids are sent exactly as passed. Failures come back through
                    // ResultResponse.error with the exception message.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/getBillStatusFill";
                    var postData = new NameValueCollection
                    {
                        {"billtype", billtype },
                        {"billdetailid", billdetailid }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    ResultResponse response = JsonConvert.DeserializeObject<ResultResponse>(result);
                    return response;
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "FillCheck error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 查询加工单据列表
        /// </summary>
        /// <param name="query">布票号</param>
        /// <param name="machineid">机号</param>
        /// <param name="bDate">开始日期</param>
        /// <param name="eDate">结束日期</param>
        /// <returns>返回开单列表</returns>
        public static ResultResponse getBillStatusList(string query, string machineid, DateTime bDate, DateTime eDate)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // The dates are cut to yyyy-MM-dd and the time of day is dropped, so a bDate
                    // at 14:30 is sent as just its calendar day.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/getBillStatusList";
                    var postData = new NameValueCollection
                    {
                        {"query", query },
                        {"machineid", machineid },
                        {"bDate", bDate.ToString("yyyy-MM-dd") }, 
                        {"eDate", eDate.ToString("yyyy-MM-dd") }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    ResultResponse response = JsonConvert.DeserializeObject<ResultResponse>(result);
                    return response;
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "getBillStatusList error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 复制单据
        /// </summary>
        /// <param name="billstatusid">单据ID</param>
        /// <param name="num">复制次数</param>
        /// <returns>返回复制结果</returns>
        public static ResultResponse copyBillStatus(string billstatusid,string num)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // num is the copy count as text. machineid falls back to an empty string when
                    // MachineName is null.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/copyBillStatus";
                    var postData = new NameValueCollection
                    {
                        {"num", num },
                        {"billstatusid", billstatusid },
                        {"machineid", dataEntity.MachineName ?? "" }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    ResultResponse response = JsonConvert.DeserializeObject<ResultResponse>(result);
                    return response;
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "FillCheck error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 将JSon格式的字符串反序列化为字典
        /// </summary>
        /// <typeparam name="TKey">泛型类型中键的类型</typeparam>
        /// <typeparam name="TValue">泛型类型中值的类型</typeparam>
        /// <param name="jsonStr">待反序列化的JSon格式字符串</param>
        /// <returns>字典</returns>
        public static Dictionary<TKey, TValue> DeserializeStringToDictionary<TKey, TValue>(string jsonStr)
        {
            // Null or empty input gives an empty dictionary. The JSON literal null makes Json.NET
            // return null, and JSON that is not an object throws.
            if (string.IsNullOrEmpty(jsonStr))
                return new Dictionary<TKey, TValue>();

            return JsonConvert.DeserializeObject<Dictionary<TKey, TValue>>(jsonStr);
        }
  
        /// <summary>
        /// 获取开单明细
        /// </summary>
        /// <param name="billId">单据ID</param>
        /// <param name="cutCode">切片批号</param>
        /// <returns>开单明细列表</returns>
        public static BillDetailResponse GetBillDetail(long billId, string cutCode)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Posts billid and cutCode and returns the detail rows in
                    // BillDetailResponse.data, or code "1" with the message on failure.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/getBillDetail";
                    var postData = new NameValueCollection
                    {
                        { "billid", billId.ToString() },
                        { "cutCode", cutCode }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<BillDetailResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "GetBillDetail error: " + ex.Message);
                return new BillDetailResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 保存检验（导入切片）
        /// </summary>
        /// <param name="checkData">检验数据</param>
        /// <param name="badPoints">疵点列表</param>
        /// <returns>保存结果</returns>
        public static SaveCheckResponse SaveCheck(CheckData checkData, List<BadPoint> badPoints)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    string apiUrl = dataEntity.MesApiUrl + "/touch/saveCheck";
                    
                    // workid 固定为 "0"
                    client.Headers.Add("workid", "0");

                    // The single CheckData is serialized into one form field named data.
                    var postData = new NameValueCollection
                    {
                        { "data", JsonConvert.SerializeObject(checkData) }
                    };

                    // badPoints must not be null. An empty list leaves the badpoint field out
                    // entirely rather than sending [].
                    if (badPoints.Count > 0)
                    {
                        postData.Add("badpoint", JsonConvert.SerializeObject(badPoints));
                    }

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<SaveCheckResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "SaveCheck error: " + ex.Message);
                // Numeric 1 because SaveCheckResponse.code is an int.
                return new SaveCheckResponse { code = 1, msg = ex.Message };
            }
        }

        /// <summary>
        /// 完成本卷检验
        /// </summary>
        /// <param name="billDetailId">明细ID</param>
        /// <returns>完成结果</returns>
        public static FinishResponse FinishByDetailId(int billDetailId)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Posts only the detail id and returns the server's reply as bound.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/finishByDetailid";
                    var postData = new NameValueCollection
                    {
                        { "billdetailid", billDetailId.ToString() }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<FinishResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "FinishByDetailId error: " + ex.Message);
                return new FinishResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 删除已打印的标签
        /// </summary>
        /// <param name="id">标签ID（checkId）</param>
        /// <returns>删除结果</returns>

        public static DeleteResponse DeleteLabel(int id)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Plain WebClient without session headers, unlike DeleteStatusDetail.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/delete";
                    var postData = new NameValueCollection
                    {
                        { "id", id.ToString() }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<DeleteResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "DeleteLabel error: " + ex.Message);
                return new DeleteResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 查询检验记录列表
        /// </summary>
        /// <param name="billCode">布票单号（留空查所有）</param>
        /// <returns>已打印标签列表</returns>
        public static QueryCheckListResponse QueryCheckList(string billCode)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    string apiUrl = dataEntity.MesApiUrl + "/touch/queryCheckList";
                    var postData = new NameValueCollection
                    {
                        { "billcode", billCode } // billcode 为可选参数，传 null 则查询所有布票信息
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<QueryCheckListResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "QueryCheckList error: " + ex.Message);
                return new QueryCheckListResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 解析面料编码
        /// </summary>
        /// <param name="fabricBarcode">待解析面料的条码</param>
        /// <returns>解析结果</returns>
        public static ParseGardaLiaCheckResponse ParseGardaLiaCheck(string fabricBarcode)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // The scanned barcode is sent under the form field name id.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/parseGardaLiaCheck";
                    var postData = new NameValueCollection
                    {
                        { "id", fabricBarcode }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<ParseGardaLiaCheckResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "ParseGardaLiaCheck error: " + ex.Message);
                return new ParseGardaLiaCheckResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 用户登录
        /// </summary>
        /// <param name="login">用户名/工号</param>
        /// <param name="password">密码</param>
        /// <param name="uuid">设备标识（默认使用机器名）</param>
        /// <returns>登录结果</returns>
        public static LoginResponse UserLogin(string login, string password, string uuid = null)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Returns the server reply only and stores nothing. Saving the session is left
                    // to SetCurrentUserInfo, and this request itself carries no session headers.
                    string apiUrl = dataEntity.MesApiUrl + "/appapi/login";
                    // uuid defaults to Environment.MachineName when null or empty; for example, a
                    // PC named LINE01 sends uuid=LINE01.
                    var postData = new NameValueCollection
                    {
                        { "login", login },
                        { "password", password },
                        { "uuid", string.IsNullOrEmpty(uuid) ? System.Environment.MachineName : uuid }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<LoginResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "UserLogin error: " + ex.Message);
                return new LoginResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 获取下一个自增标签号
        /// </summary>
        /// <param name="codeName">编码名称（切片批号）</param>
        /// <param name="defVal">初始值（默认10001）</param>
        public static NextCodeResponse NextCode(string codeName = "切片批号", string defVal = "10001")
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // codename and defVal are forwarded as given; the returned code is not parsed
                    // here.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/nextCode";
                    var postData = new NameValueCollection
                    {
                        { "codename", codeName },
                        { "defVal", defVal }
                    };
                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<NextCodeResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "NextCode error: " + ex.Message);
                return new NextCodeResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 获取批编码（面料/辅料/外发批编码）
        /// </summary>
        /// <param name="id">明细ID</param>
        /// <param name="billCode">开单单据编码</param>
        /// <param name="codeType">编码类型：面料/辅料/外发</param>
        public static NextCodeResponse NextPibuCode(string id, string billCode, string codeType = "面料")
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    string apiUrl = dataEntity.MesApiUrl + "/touch/nextPibuCode";
                    var postData = new NameValueCollection
                    {
                        { "codetype", codeType },
                        { "id", id }
                    };
                    // billcode is added only when non-empty, so the server sees the field as
                    // absent rather than blank.
                    if (!string.IsNullOrEmpty(billCode))
                    {
                        postData.Add("billcode", billCode);
                    }
                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<NextCodeResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "NextPibuCode error: " + ex.Message);
                return new NextCodeResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 根据品名ID获取打印模板（格式模板）
        /// </summary>
        /// <param name="itemId">品名ID</param>
        /// <param name="fileType">模板类型：item=品名模板 company=公司模板</param>
        public static PrintTemplateResponse GetItemPrintTemplate(string itemId, string fileType = "item")
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // fileType is forwarded unchecked as filetype, alongside itemId.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/getItemPrintTemplate";
                    client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                    var postData = new NameValueCollection
                    {
                        { "filetype", fileType },
                        { "itemId", itemId }
                    };
                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<PrintTemplateResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "GetItemPrintTemplate error: " + ex.Message);
                return new PrintTemplateResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 下载打印模板文件到本地 打印模板 文件夹
        /// </summary>
        public static bool DownloadPrintTemplate(int templateId, string fileName, string fullPath)
        {
            try
            {
                // The 打印模板 folder under the executable is created, but the bytes go to fullPath,
                // which may lie elsewhere. PrintBill loads templates only from this folder.
                string dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "打印模板");
                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }
                using (WebClient client = new WebClient())
                {
                    string apiUrl = dataEntity.MesApiUrl + "/data/file/downloadBillfile";
                    client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                    var postData = new NameValueCollection
                    {
                        { "filename", fileName },
                        { "id", templateId.ToString() }
                    };
                    // Whatever bytes come back with a success status are written, replacing any
                    // file already at fullPath.
                    byte[] fileData = client.UploadValues(apiUrl, postData);
                    File.WriteAllBytes(fullPath, fileData);
                    return true;
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "下载打印模板失败: " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// 执行SQL查询
        /// </summary>
        public static ResultResponse ExecSql(string sql)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Sends the SQL text to execSQL exactly as passed. ReportFetchRecord is the
                    // caller in this class and substitutes its parameter before calling.
                    string apiUrl = dataEntity.MesApiUrl + "/touch/execSQL";
                    var postData = new NameValueCollection
                    {
                        { "sql", sql }
                    };
                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<ResultResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "QueryBill error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 获取面料信息
        /// </summary>
        /// <param name="billId">单据ID</param>
        /// <param name="processType">加工类型</param>
        /// <param name="cutNo">卷号</param>
        /// <returns>面料信息</returns>
        public static FabricInfoResponse GetFabricInfo(int billId, string processType, string cutNo)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // item1 is sent as an empty string every time, and processType goes out under
                    // the name billStatus.
                    string apiUrl = dataEntity.MesApiUrl + "/appapi/selectBillstatusDetailInfo";
                    var postData = new NameValueCollection
                    {
                        { "billStatusId", billId.ToString() },
                        { "item1", "" },
                        { "cutNo", cutNo },
                        { "billStatus", processType }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<FabricInfoResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "GetFabricInfo error: " + ex.Message);
                return new FabricInfoResponse() { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 修改开单单据状态
        /// </summary>
        /// <param name="billId">单据ID</param>
        /// <param name="status">状态</param>
        /// <param name="cutCode">切片批号</param>
        /// <param name="cutLength">裁剪长度</param>
        /// <returns>修改结果</returns>
        public static ResultResponse ChangeBillStatus(long billId,string status, string cutCode, double cutLength = 0)
        {
            try
            {
                string apiUrl = dataEntity.MesApiUrl +"/touch/changeReviewed";
                // cutLength uses double.ToString under the current culture: 12.5 becomes "12.5" in
                // a dot-decimal culture and "12,5" in a comma-decimal one. A null cutCode throws
                // at ToString and ends in the catch.
                var sendData = new NameValueCollection
                {
                    {"id", billId.ToString()},
                    {"cutCode", cutCode.ToString() },
                    {"cutLength", cutLength.ToString() },
                    {"status",status }
                };

                // 使用统一方法，自动添加header
                string result = CallApiWithHeaders(apiUrl, sendData);
                ResultResponse response = JsonConvert.DeserializeObject<ResultResponse>(result);
                return response;
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "ChangeBillStatus error: " + ex.Message);
                return ResultResponse.error( ex.Message);
            }
        }

        /// <summary>
        /// 保存验布
        /// </summary>
        /// <param name="sendData">要保存的数据</param>
        /// <returns>保存结果</returns>
        public static ResultResponse SaveBillStatus(NameValueCollection sendData)
        {
            try
            {
                // The caller builds the whole form; this method only routes it through
                // CallApiWithHeaders so the session headers are added.
                string apiUrl = dataEntity.MesApiUrl + "/appapi/saveBillStatus";
                
                // 使用统一方法，自动添加header
                string result = CallApiWithHeaders(apiUrl, sendData);
                ResultResponse response = JsonConvert.DeserializeObject<ResultResponse>(result);
                return response;
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "SaveBillStatus error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 请求申请软件版本
        /// </summary>
        /// <param name="apptype">应用类型</param>
        /// <returns>参数请求结果</returns>
        public static async System.Threading.Tasks.Task<ResultResponse> getVersion(string apptype)
        {
            try
            {
                // A single apptype field, so AsyncRequestWebAPI takes its POST branch.
                var postValues = new NameValueCollection();
                postValues.Add("apptype", apptype);

                ResultResponse result = await AsyncRequestWebAPI(postValues, dataEntity.MesApiUrl + "/touch/getVersion");
                return result;
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "getVersion error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 发送异步Http请求
        /// </summary>
        /// <param name="postValues">参数</param>
        /// <param name="url">Url</param>
        /// <returns>请求结果</returns>
        public static async System.Threading.Tasks.Task<ResultResponse> AsyncRequestWebAPI(NameValueCollection postValues, string url)
        {
            try
            {
                // Task.Run moves the blocking WebClient call onto a thread-pool thread so UI
                // callers can await it. Exceptions inside the lambda surface at the await and are
                // caught below.
                return await System.Threading.Tasks.Task.Run(() => {
                    using (WebClient client = new WebClient())
                    {
                        client.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                        
                        // 添加header
                        if (!string.IsNullOrEmpty(CurrentSessionId))
                        {
                            client.Headers["sessionId"] = CurrentSessionId;
                        }
                        if (!string.IsNullOrEmpty(CurrentWorkId))
                        {
                            client.Headers["workid"] = CurrentWorkId;
                        }
                        
                        string result;
                        // A null or empty collection switches to a GET of the URL. DownloadString
                        // decodes with the client's default Encoding, while the POST reply is
                        // decoded as UTF-8.
                        if (postValues == null || postValues.Count == 0)
                        {
                            result = client.DownloadString(url);
                        }
                        else
                        {
                            byte[] responseBytes = client.UploadValues(url, postValues);
                            result = Encoding.UTF8.GetString(responseBytes);
                        }
                        
                        return JsonConvert.DeserializeObject<ResultResponse>(result);
                    }
                });
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "AsyncRequestWebAPI error: " + ex.Message);
                return ResultResponse.error(ex.Message);
            }
        }

        /// <summary>
        /// 下载文件回调
        /// </summary>
        /// <param name="current">当前下载大小</param>
        /// <param name="total">总大小</param>
        public delegate void HttpDownloadCallback(long current, long total);

        /// <summary>
        /// 下载文件
        /// </summary>
        /// <param name="url">完整的文件地址</param>
        /// <param name="filePath">要保存的绝对路径</param>
        /// <param name="callback">下载进度回调</param>
        /// <returns>文件绝对路径</returns>
        public static string HttpDownloadFile(string url, string filePath, HttpDownloadCallback callback = null)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Forwards bytes received and the expected total. The total is -1 when the
                    // server sends no length.
                    client.DownloadProgressChanged += delegate (object sender, DownloadProgressChangedEventArgs e)
                    {
                        callback?.Invoke(e.BytesReceived, e.TotalBytesToReceive);
                    };
                    client.DownloadFileTaskAsync(url, filePath).GetAwaiter().GetResult(); // 同步的 DownloadFile 不触发进度事件；须在工作线程调用
                    WriteLog("INFO", "文件下载成功: " + filePath);
                    return filePath;
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "HttpDownloadFile error: " + ex.Message);
                // An empty string signals failure, so callers test for "" instead of catching an
                // exception.
                return "";
            }
        }

        /// <summary>
        /// 检查更新
        /// </summary>
        public static async void checkUpdate()
        {
            // async void cannot be awaited by callers, so the whole body is wrapped to keep
            // exceptions from escaping to the synchronization context.
            try
            {
                // 调用 getVersion API 获取版本信息
                string version = "";
                ResultResponse ver_data = await getVersion("check3");
                // Only code "0" with non-null data counts as a version. Anything else leaves
                // version empty, and the method ends without prompting.
                if (ver_data != null && ver_data.code == "0" && ver_data.data != null)
                {
                    version = ver_data.data.ToString();
                }

                // Plain string inequality against APP/version in axis.ini (default "1.0"), not an
                // ordering. Local "1.2" and server "1.10" differ, so the prompt also appears when
                // the server's version is older.
                if (version != "" && ReadIni("APP", "version", "1.0") != version)
                {
                    // 发现更新，显示确认对话框
                    DialogResult result = MessageBox.Show(
                        "发现新版本程序！\n当前版本: " + ReadIni("APP", "version", "1.0") + "\n最新版本: " + version + "\n\n是否要更新程序？",
                        "发现新版本",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question);

                    if (result == DialogResult.Yes)
                    {
                        // 创建进度窗口
                        FrmUpdateProgress updateForm = new FrmUpdateProgress();
                        // The installer name is built from the version string, and the same name
                        // is used for the local file in the startup folder.
                        string url = "http://download.vendor.example/check/检验终端3_update_" + version + ".exe";
                        string filePath = Path.Combine(Application.StartupPath, "检验终端3_update_" + version + ".exe");
                        
                        updateForm.SetDownloadInfo(url, filePath, version);
                        // ShowDialog blocks until the progress form closes; DownloadSuccess is
                        // read only after that.
                        updateForm.ShowDialog();
                        
                        // 下载完成后，启动更新程序
                        if (updateForm.DownloadSuccess)
                        {
                            try
                            {
                                System.Diagnostics.Process process = new System.Diagnostics.Process();
                                process.StartInfo.FileName = Path.GetFullPath(filePath);
                                process.Start();
                                // Exit(0) ends this process immediately after the downloaded
                                // executable starts; nothing after this line runs.
                                System.Environment.Exit(0);
                            }
                            catch (Exception ex)
                            {
                                WriteLog("ERROR", "启动更新程序失败: " + ex.Message);
                                MessageBox.Show("启动更新程序失败: " + ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "checkUpdate error: " + ex.Message);
            }
        }

        /// <summary>
        /// 打印布票（本地 .grf 模板，使用 gregn6Lib）
        /// </summary>
        private static gregn6Lib.GridppReport report;

        /// <summary>
        /// 创建报表对象，取明细记录时从 ExecSql 填充
        /// </summary>
        public static void InitializeReport()
        {
            // Must run before PrintBill, which uses report without a null check. Calling it again
            // creates a new report and attaches the handler to that one.
            report = new gregn6Lib.GridppReport();
            report.FetchRecord += ReportFetchRecord;
        }

        public static void PrintBill(string reportname, Dictionary<string, string> dic, int printQty = 1)
        {
            try
            {
                // reportname is a file name without its extension under 打印模板; for example, "label"
                // loads 打印模板\label.grf.
                string grfPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "打印模板", reportname + ".grf");
                report.LoadFromFile(grfPath);

                foreach (KeyValuePair<string, string> kv in dic)
                {
                    // Every key must name a parameter of the loaded template; values are assigned
                    // as strings in dictionary order.
                    report.Parameters[kv.Key].AsString = kv.Value;
                }

                // printQty sets the printer's copy count and defaults to 1.
                report.Printer.Copies = printQty;
                if (dataEntity.Prview)
                {
                    report.PrintPreview(true);
                }
                else
                {
                    report.Print(false);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "PrintBill error: " + ex.Message);
                // Unlike the API wrappers, print failures are rethrown after logging so the caller
                // sees them.
                throw;
            }
        }

        #region 打印相关

        /// <summary>
        /// 当明细的打印格式只有一条记录时，可以用本函数填充
        /// </summary>
        private static void ReportFetchRecord()
        {
            // Runs when the report fetches records. It takes the detail grid's QuerySQL, replaces
            // :单据ID with the 单据ID parameter with single quotes doubled, and sends the result
            // through ExecSql. For example, a parameter O'1 turns "= ':单据ID'" into "= 'O''1'".
            string sql = report.DetailGrid.Recordset.QuerySQL;
            sql = sql.Replace(":单据ID", (report.Parameters["单据ID"].AsString ?? "").Replace("'", "''"));
            ResultResponse res = ExecSql(sql);
            // A failed query leaves the report without detail rows and shows no message.
            if (res.code != "0") return;

            if (res.code == "0")
            {
                // data may be a single JObject or a JArray; each object is handed to
                // GridReportHelper.FillRecordToReport in turn.
                if (res.data is JObject jObjectData)
                {
                    // 如果是单个 JObject，直接处理
                    GridReportHelper.FillRecordToReport(report, jObjectData);
                }
                else
                {
                    // 如果是数组，遍历并逐个处理
                    var jArrayData = (JArray)res.data;
                    // Any other data shape, such as a plain value, fails the JArray or JObject
                    // cast, and the exception leaves the handler.
                    foreach (var jToken in jArrayData)
                    {
                        GridReportHelper.FillRecordToReport(report, (JObject)jToken);
                    }
                }
            }
        }
        #endregion
        
        /// <summary>
        /// 按泛型List生成Datatable
        /// </summary>
        /// <typeparam name="T">集合项类型</typeparam>
        /// <param name="list">集合对象</param>
        /// <returns>DataTable</returns>
        public static DataTable ListToDataTable<T>(List<T> list)
        {
            //创建属性的集合    
            DataTable dt = new DataTable();
            //获得反射的入口
            if (list.Count > 0)
            {
                // An empty list returns a table with no columns at all, not an empty table
                // carrying the property schema.
                System.Reflection.PropertyInfo[] propertys = typeof(T).GetProperties();    
                foreach (System.Reflection.PropertyInfo p in propertys)
                {
                    // A Nullable<T> property becomes a column of T because DataTable columns
                    // cannot be Nullable<T>. Its nulls are stored as DBNull.Value below.
                    dt.Columns.Add(p.Name, Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType);
                }
                foreach (T t in list)
                {
                    DataRow tempDataRow = dt.NewRow();
                    foreach (System.Reflection.PropertyInfo p in propertys)
                    {
                        tempDataRow[p.Name] = p.GetValue(t, null) ?? DBNull.Value;
                    }
                    dt.Rows.Add(tempDataRow);
                }
            }
            return dt;
        }
        
        /// <summary>
        /// Builds an all-string table whose columns are the grid's DataPropertyName values, or the
        /// column Name where that is empty. The grid is only read here and never reassigned through
        /// ref.
        /// </summary>
        public static DataTable ConvertResultResponseToDataTable(ResultResponse apiResult,ref fzGrid fzGrid)
        {
            System.Data.DataTable dataTable = new System.Data.DataTable();
            
            try
            {
                // A non-zero code or null data returns a table with no columns, and so does a grid
                // with no columns. A parse failure is logged and returns whatever columns and rows
                // were built before it.
                if (apiResult != null && apiResult.code == "0" && apiResult.data != null)
                {
                    //使用Grid的有效属性名（或列名）
                    System.Collections.Generic.List<string> columnNames = new System.Collections.Generic.List<string>();
                    foreach (System.Windows.Forms.DataGridViewColumn column in fzGrid.Columns)
                    {
                        if (!string.IsNullOrEmpty(column.DataPropertyName))
                        {
                            columnNames.Add(column.DataPropertyName);
                        }
                        else
                        {
                            columnNames.Add(column.Name);
                        }
                    }
                    if (columnNames.Count == 0)
                    {
                        return dataTable;
                    }

                    //创建DataTable列
                    foreach (string columnName in columnNames)
                    {
                        dataTable.Columns.Add(columnName, typeof(string));
                    }

                    //解析JSON数据
                    string jsonData = Convert.ToString(apiResult.data);
                    JArray jsonArray = JArray.Parse(jsonData);
                    
                    //填充数据行
                    foreach (JToken item in jsonArray)
                    {
                        // Elements that are not objects are skipped. Missing keys and JSON nulls
                        // become empty strings: {"a":1} against columns a, b gives a="1", b="".
                        if (item is JObject jsonObject)
                        {
                            System.Data.DataRow row = dataTable.NewRow();
                            foreach (string columnName in columnNames)
                            {
                                string cellValue = jsonObject[columnName]?.ToString() ?? "";
                                row[columnName] = cellValue;
                            }
                            dataTable.Rows.Add(row);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "ConvertResultResponseToDataTable error: " + ex.Message);
            }
            
            return dataTable;
        }

        /// <summary>
        /// 获取设备状态
        /// </summary>
        public static ResultResponse GetMachineStatus(string assetCode)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // Uses the /alm path rather than /touch. On failure it returns code "1" with
                    // the message, built inline rather than through ResultResponse.error.
                    string apiUrl = dataEntity.MesApiUrl + "/alm/getMachineStatus";
                    var postData = new NameValueCollection
                    {
                        { "assetCode", assetCode }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<ResultResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "GetMachineStatus error: " + ex.Message);
                return new ResultResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 更改设备状态
        /// </summary>
        public static ResultResponse ChangeMachineStatus(string assetCode, string status)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    // status is passed as given; it is not checked against the configured status
                    // lists.
                    string apiUrl = dataEntity.MesApiUrl + "/alm/changeMachineStatus";
                    var postData = new NameValueCollection
                    {
                        { "assetCode", assetCode },
                        { "status", status }
                    };

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<ResultResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "ChangeMachineStatus error: " + ex.Message);
                return new ResultResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// 分派维修人员（通知维修）
        /// 传 personName、machineName、assetCode 给服务端，personPhone 非空时一并下发。
        /// </summary>
        public static ResultResponse CallPerson(string personName, string personPhone = null)
        {
            try
            {
                using (WebClient client = new WebClient())
                {
                    string apiUrl = dataEntity.MesApiUrl + "/alm/notifyCall";
                    // MachineName falls back to this PC's name, and assetCode falls back to that
                    // resolved name. With neither configured, both fields carry
                    // Environment.MachineName.
                    string mName = dataEntity.MachineName ?? Environment.MachineName;
                    var postData = new NameValueCollection
                    {
                        { "personName", personName },
                        { "machineName", mName },
                        { "assetCode", dataEntity.AssetCode ?? mName }
                    };
                    // The phone is trimmed and added only when it has non-whitespace text; the
                    // indexer adds the key because it is not present yet.
                    if (!string.IsNullOrWhiteSpace(personPhone))
                        postData["personPhone"] = personPhone.Trim();

                    byte[] responseBytes = client.UploadValues(apiUrl, postData);
                    string result = Encoding.UTF8.GetString(responseBytes);
                    return JsonConvert.DeserializeObject<ResultResponse>(result);
                }
            }
            catch (Exception ex)
            {
                WriteLog("ERROR", "CallPerson error: " + ex.Message);
                return new ResultResponse { code = "1", msg = ex.Message };
            }
        }
    }
}
