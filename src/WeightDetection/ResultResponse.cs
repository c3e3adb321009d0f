/*
 * Response shape with string code, message, payload and success flag; error builds a failed one
 * with code "-1" and no data.
 */
namespace WeightDetection
{
    /// <summary>
    /// 通用接口响应（code 为 "0" 表示成功）
    /// </summary>
    public class ResultResponse
    {
        public string code { get; set; }
        public string msg { get; set; }
        public object data { get; set; }
        public string success { get; set; }

        public static ResultResponse error(string msg)
        {
            return new ResultResponse { code = "-1", msg = msg, success = "false" };
        }
    }
}
