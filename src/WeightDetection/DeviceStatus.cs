/*
 * Loads device-status groups, colors and call persons from PublicClass.dataEntity into static
 * tables, then answers whether a status change is allowed and which colors a status button gets.
 * Each group pairs a start status with an end status. From an idle status only a group start is
 * allowed, and from a start only that group's own end is allowed. Initialize must run before the
 * rule and color methods, which otherwise see the empty field defaults. Status changes go to the
 * server through PublicClass, and only on success is CurrentStatus updated and the open frmReport
 * toolbar refreshed.
 */
using Newtonsoft.Json.Linq;
using Sunny.UI;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace WeightDetection
{
    /// <summary>
    /// One configured status group. Start and End are the status strings, and the color strings use
    /// the "#RRGGBB" or "R,G,B" forms read by ParseColor, with blanks falling back to defaults.
    /// </summary>
    public class DeviceStatusGroupItem
    {
        public string Title { get; set; }
        public string Start { get; set; }
        public string End { get; set; }
        public string StartColor { get; set; }
        public string EndColor { get; set; }
        public string StartHoverColor { get; set; }
        public string EndHoverColor { get; set; }
    }

    /// <summary>
    /// A callable person; Color and HoverColor use the same formats as group colors, and Phone is
    /// not read in this class.
    /// </summary>
    public class CallPersonItem
    {
        public string Name { get; set; }
        public string Phone { get; set; }
        public string Color { get; set; }
        public string HoverColor { get; set; }
    }

    public static class DeviceStatusManager
    {
        /// <summary>
        /// Holds the trimmed configured value or "停机"; GetButtonColors checks it before any group,
        /// and Initialize adds it to the idle set.
        /// </summary>
        private static string _stoppedStatus;

        public static IReadOnlyList<DeviceStatusGroupItem> Groups
        {
            get { return _groups; }
        }

        /// <summary>
        /// Rebuilds every table from the current config on each call, so calling it again after the
        /// config changes replaces the earlier rules.
        /// </summary>
        public static void Initialize()
        {
            var cfg = PublicClass.dataEntity;
            // A missing or empty group list falls back to DefaultGroups.
            _groups = cfg != null && cfg.DeviceStatusGroups != null && cfg.DeviceStatusGroups.Count > 0
                ? cfg.DeviceStatusGroups
                : DefaultGroups;
            _stoppedStatus = !string.IsNullOrWhiteSpace(cfg?.StoppedDeviceStatus)
                ? cfg.StoppedDeviceStatus.Trim()
                : "停机";
            _stoppedColor = ParseColor(cfg?.StoppedStatusColor, Color.FromArgb(150, 150, 150));
            // The stopped hover is 80% of the stopped color, e.g. the default 150,150,150 becomes
            // 120,120,120.
            _stoppedHoverColor = Darken(_stoppedColor, 0.8f);
            _defaultCallColor = ParseColor(cfg?.CallPersonButtonColor, Color.FromArgb(37, 99, 235));
            _defaultCallHoverColor = ParseColor(cfg?.CallPersonButtonHoverColor, Color.FromArgb(59, 130, 246));

            _activeStarts = new HashSet<string>(
                _groups.Select(g => g.Start).Where(s => !string.IsNullOrEmpty(s)),
                StringComparer.Ordinal);

            // ToDictionary throws if two groups share a Start. Groups with an empty End are left
            // out, so their start has no allowed next status.
            _startToEnd = _groups
                .Where(g => !string.IsNullOrEmpty(g.Start) && !string.IsNullOrEmpty(g.End))
                .ToDictionary(g => g.Start, g => g.End, StringComparer.Ordinal);

            // Each group's End is added below, so ending a group makes the device idle again.
            _idleStatuses = new HashSet<string>(StringComparer.Ordinal) { "", "空闲", "关闭" };
            if (!string.IsNullOrEmpty(_stoppedStatus))
                _idleStatuses.Add(_stoppedStatus);
            foreach (var g in _groups)
            {
                if (!string.IsNullOrEmpty(g.End))
                    _idleStatuses.Add(g.End);
            }
            if (cfg != null && !string.IsNullOrWhiteSpace(cfg.IdleDeviceStatuses))
            {
                // Splits on both the ASCII comma and the full-width comma.
                foreach (var s in cfg.IdleDeviceStatuses.Split(new[] { ',', '，' }))
                {
                    var t = s.Trim();
                    if (!string.IsNullOrEmpty(t))
                        _idleStatuses.Add(t);
                }
            }
        }

        /// <summary>
        /// With the defaults, "生产开始" to "生产结束" is allowed but "生产开始" to "休息开始" is not. A null from
        /// counts as idle, so it never reaches TryGetValue.
        /// </summary>
        public static bool IsValidTransition(string from, string to)
        {
            if (string.IsNullOrEmpty(to))
                return false;
            if (IsIdleStatus(from))
                return _activeStarts.Contains(to);
            string expectedEnd;
            return _startToEnd.TryGetValue(from, out expectedEnd) && to == expectedEnd;
        }

        /// <summary>
        /// Any status that is not a group start counts as idle. A start that is also in the idle
        /// set, for example through IdleDeviceStatuses, is treated as idle too.
        /// </summary>
        public static bool IsIdleStatus(string status)
        {
            if (string.IsNullOrWhiteSpace(status))
                return true;
            if (_idleStatuses.Contains(status))
                return true;
            return !_activeStarts.Contains(status);
        }

        /// <summary>
        /// True when at least one group's start or end button would be enabled from the current
        /// status.
        /// </summary>
        public static bool HasAnyEnabledAction(string current)
        {
            return _groups.Any(g => IsValidTransition(current, g.Start) || IsValidTransition(current, g.End));
        }

        /// <summary>
        /// Names the required end only when current is a group start; otherwise it returns the
        /// generic message.
        /// </summary>
        public static string GetTransitionTip(string current)
        {
            string expectedEnd;
            if (_startToEnd.TryGetValue(current, out expectedEnd))
                return "当前为【" + current + "】，请先点击【" + expectedEnd + "】后再切换。";
            return "当前状态不允许该操作";
        }

        /// <summary>
        /// Checks the stopped status first, then the first group in list order whose Start or End
        /// matches. Start defaults to green, End to red, and hover defaults to 80% of the
        /// background; unmatched statuses get gray.
        /// </summary>
        public static (Color back, Color hover) GetButtonColors(string status)
        {
            if (status == _stoppedStatus)
                return (_stoppedColor, _stoppedHoverColor);

            foreach (var g in _groups)
            {
                if (g.Start == status)
                {
                    var bg = ParseColor(g.StartColor, Color.FromArgb(22, 163, 74));
                    return (bg, ParseColor(g.StartHoverColor, Darken(bg, 0.8f)));
                }
                if (g.End == status)
                {
                    var bg = ParseColor(g.EndColor, Color.FromArgb(220, 38, 38));
                    return (bg, ParseColor(g.EndHoverColor, Darken(bg, 0.8f)));
                }
            }
            return (Color.FromArgb(150, 150, 150), Color.FromArgb(120, 120, 120));
        }

        /// <summary>
        /// The hover defaults to 85% of the background, e.g. 37,99,235 becomes 31,84,199 after
        /// truncation. A null person gets the configured defaults.
        /// </summary>
        public static (Color back, Color hover) GetCallButtonColors(CallPersonItem person)
        {
            if (person == null)
                return (_defaultCallColor, _defaultCallHoverColor);
            var bg = ParseColor(person.Color, _defaultCallColor);
            return (bg, ParseColor(person.HoverColor, Darken(bg, 0.85f)));
        }

        /// <summary>
        /// Structured CallPersonItems take precedence, with blank names dropped. Otherwise the
        /// comma-separated CallPersons string yields name-only items. No config yields an empty
        /// list.
        /// </summary>
        public static List<CallPersonItem> GetCallPersons()
        {
            var cfg = PublicClass.dataEntity;
            if (cfg != null && cfg.CallPersonItems != null && cfg.CallPersonItems.Count > 0)
                return cfg.CallPersonItems.Where(p => !string.IsNullOrWhiteSpace(p.Name)).ToList();

            var list = new List<CallPersonItem>();
            var persons = cfg?.CallPersons?.Trim();
            if (string.IsNullOrEmpty(persons))
                return list;
            foreach (var n in persons.Split(new[] { ',', '，' }))
            {
                var name = n.Trim();
                if (!string.IsNullOrEmpty(name))
                    list.Add(new CallPersonItem { Name = name });
            }
            return list;
        }

        /// <summary>
        /// Null is stored as an empty string, and the toolbar is not refreshed for an empty status.
        /// </summary>
        public static void SetLocalStatus(string status)
        {
            CurrentStatus = status ?? "";
            NotifyToolbarRefresh(CurrentStatus);
        }

        /// <summary>
        /// The machine key is AssetCode, or MachineName when AssetCode is empty. Only code "0"
        /// counts here, unlike IsApiSuccess. Exceptions, failures and blank statuses fall through
        /// to InitialDeviceStatus; if that is blank too, CurrentStatus is left unchanged.
        /// </summary>
        public static void RefreshCurrentStatusFromServer()
        {
            try
            {
                var mech = string.IsNullOrEmpty(PublicClass.dataEntity?.AssetCode) ? PublicClass.dataEntity?.MachineName : PublicClass.dataEntity.AssetCode;
                if (string.IsNullOrWhiteSpace(mech))
                    return;
                var result = PublicClass.GetMachineStatus(mech);
                if (result != null && result.code == "0")
                {
                    var status = ParseStatusFromData(result.data);
                    if (!string.IsNullOrWhiteSpace(status))
                    {
                        SetLocalStatus(status);
                        return;
                    }
                }
            }
            catch { }

            var initial = PublicClass.dataEntity?.InitialDeviceStatus?.Trim();
            if (!string.IsNullOrEmpty(initial))
                SetLocalStatus(initial);
        }

        /// <summary>
        /// The local status changes only after the server accepts it. Exceptions are turned into a
        /// code "1" response carrying the exception message.
        /// </summary>
        public static ResultResponse TryApplyStatus(string status)
        {
            try
            {
                var machineNo = string.IsNullOrEmpty(PublicClass.dataEntity?.AssetCode) ? PublicClass.dataEntity?.MachineName : PublicClass.dataEntity.AssetCode;
                var result = PublicClass.ChangeMachineStatus(machineNo, status);
                if (IsApiSuccess(result))
                    SetLocalStatus(status);
                return result;
            }
            catch (Exception ex)
            {
                return new ResultResponse { code = "1", msg = ex.Message };
            }
        }

        /// <summary>
        /// Success is code "0" or a success field equal to "true" in any letter case.
        /// </summary>
        public static bool IsApiSuccess(ResultResponse result)
        {
            if (result == null)
                return false;
            if (result.code == "0")
                return true;
            return string.Equals(result.success, "true", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Does nothing for a null or disposed host; the tip uses a duration of 3000.
        /// </summary>
        public static void ShowStatusChangeTip(Form host, ResultResponse result)
        {
            if (host == null || host.IsDisposed)
                return;
            var message = FormatApiMessage(result);
            if (IsApiSuccess(result))
                FormEx.ShowSuccessTip(host, message, 3000, true);
            else
                FormEx.ShowErrorTip(host, message, 3000, true);
        }

        /// <summary>
        /// Joins the trimmed msg and the data text on separate lines and skips data text equal to
        /// msg, so msg "ok" with data "ok" gives just "ok". With neither present, the text depends
        /// on IsApiSuccess.
        /// </summary>
        public static string FormatApiMessage(ResultResponse result)
        {
            if (result == null)
                return "服务器无响应";
            var parts = new List<string>();
            if (!string.IsNullOrWhiteSpace(result.msg))
                parts.Add(result.msg.Trim());
            if (result.data != null)
            {
                string text = result.data as string ?? result.data.ToString();
                if (!string.IsNullOrWhiteSpace(text) && !parts.Contains(text.Trim()))
                    parts.Add(text.Trim());
            }
            if (parts.Count > 0)
                return string.Join(Environment.NewLine, parts);
            return IsApiSuccess(result) ? "操作成功" : "操作失败";
        }

        /// <summary>
        /// Updates only the first open frmReport that is not disposed.
        /// </summary>
        private static void NotifyToolbarRefresh(string status)
        {
            if (string.IsNullOrEmpty(status))
                return;
            foreach (Form frm in Application.OpenForms)
            {
                if (frm is frmReport report && !report.IsDisposed)
                {
                    report.UpdateDevStatusButtonUi(status);
                    break;
                }
            }
        }

        /// <summary>
        /// A string is used as is, and a JSON object yields its "status" field. Any other value
        /// falls back to ToString.
        /// </summary>
        private static string ParseStatusFromData(object data)
        {
            if (data == null)
                return null;
            if (data is string s)
                return s;
            if (data is JObject jo)
                return jo["status"]?.ToString();
            if (data is JToken token && token.Type == JTokenType.Object)
                return token["status"]?.ToString();
            return data.ToString();
        }

        /// <summary>
        /// "#RRGGBB" gives an opaque color, and "R,G,B" ignores any parts after the third. Bad hex,
        /// non-numbers or components outside 0–255 throw inside the try and return the default.
        /// </summary>
        private static Color ParseColor(string value, Color defaultColor)
        {
            if (string.IsNullOrWhiteSpace(value))
                return defaultColor;
            value = value.Trim();
            try
            {
                if (value.StartsWith("#") && value.Length == 7)
                {
                    var hex = value.Substring(1);
                    return Color.FromArgb(255,
                        Convert.ToInt32(hex.Substring(0, 2), 16),
                        Convert.ToInt32(hex.Substring(2, 2), 16),
                        Convert.ToInt32(hex.Substring(4, 2), 16));
                }
                if (value.Contains(","))
                {
                    var parts = value.Split(',');
                    if (parts.Length >= 3)
                        return Color.FromArgb(int.Parse(parts[0].Trim()), int.Parse(parts[1].Trim()), int.Parse(parts[2].Trim()));
                }
            }
            catch { }
            return defaultColor;
        }

        /// <summary>
        /// Scales R, G and B by the factor and truncates while keeping alpha, so a factor below 1
        /// darkens the color.
        /// </summary>
        private static Color Darken(Color c, float factor)
        {
            return Color.FromArgb(c.A, (int)(c.R * factor), (int)(c.G * factor), (int)(c.B * factor));
        }

        /// <summary>
        /// Set only through SetLocalStatus.
        /// </summary>
        public static string CurrentStatus { get; private set; } = "";

        /// <summary>
        /// These initial values are what the methods see before Initialize runs.
        /// </summary>
        private static List<DeviceStatusGroupItem> _groups = new List<DeviceStatusGroupItem>();
        private static HashSet<string> _activeStarts = new HashSet<string>(StringComparer.Ordinal);
        private static Dictionary<string, string> _startToEnd = new Dictionary<string, string>(StringComparer.Ordinal);
        private static HashSet<string> _idleStatuses = new HashSet<string>(StringComparer.Ordinal);
        private static Color _stoppedColor = Color.FromArgb(150, 150, 150);
        private static Color _stoppedHoverColor = Color.FromArgb(120, 120, 120);
        private static Color _defaultCallColor = Color.FromArgb(37, 99, 235);
        private static Color _defaultCallHoverColor = Color.FromArgb(59, 130, 246);

        /// <summary>
        /// Used when the config has no groups. Its color strings use the "R,G,B" form.
        /// </summary>
        private static readonly List<DeviceStatusGroupItem> DefaultGroups = new List<DeviceStatusGroupItem>
        {
            new DeviceStatusGroupItem { Title = "生产", Start = "生产开始", End = "生产结束", StartColor = "22,163,74", EndColor = "220,38,38", StartHoverColor = "21,128,61", EndHoverColor = "185,28,28" },
            new DeviceStatusGroupItem { Title = "休息", Start = "休息开始", End = "休息结束", StartColor = "22,163,74", EndColor = "220,38,38", StartHoverColor = "21,128,61", EndHoverColor = "185,28,28" },
            new DeviceStatusGroupItem { Title = "维修", Start = "维修开始", End = "维修结束", StartColor = "150,150,150", EndColor = "22,163,74", StartHoverColor = "120,120,120", EndHoverColor = "21,128,61" }
        };
    }
}
