/*
 * Appends one detail record to a report, copying each JSON property into the report field of the
 * same name.
 */
using Newtonsoft.Json.Linq;

namespace WeightDetection
{
    /// <summary>
    /// 把查询结果填充到报表明细记录
    /// </summary>
    public static class GridReportHelper
    {
        /// <summary>
        /// 追加一条明细记录，按字段名填入 JSON 中的值
        /// </summary>
        public static void FillRecordToReport(gregn6Lib.GridppReport report, JObject record)
        {
            report.DetailGrid.Recordset.Append();
            foreach (JProperty prop in record.Properties())
            {
                gregn6Lib.IGRField field = report.FieldByName(prop.Name);
                // Properties with no matching field are skipped. A JSON null is written as an
                // empty string, and any other value as its ToString text.
                if (field != null)
                {
                    field.AsString = prop.Value.Type == JTokenType.Null ? "" : prop.Value.ToString();
                }
            }
            report.DetailGrid.Recordset.Post();
        }
    }
}
