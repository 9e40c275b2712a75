/*
 * Validates the target server's network settings by system type. Touch-screen, compliant, BACnet
 * and remote-monitor types always check IP address, subnet mask and default gateway; SDCI checks
 * them plus DNS only under manual addressing. A private-segment rule is added for remote
 * monitoring and for BACnet except BNIF. Each failure goes through ThrowInputException, which
 * finds the server's grid row and throws, so the first bad value ends the check. The subnet mask
 * is mandatory for BACnet, remote monitoring and SDCI and optional elsewhere.
 */
using System;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Checker
{
    /// <summary>
    /// サーバ入力チェッククラス
    /// </summary>
    public class ServerChecker : AbstractChecker
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="gridView"></param>
        /// <param name="settings"></param>
        public ServerChecker(AbstractGridView gridView, Settings settings) : base(gridView, settings)
        {

        }


        /// <summary>
        /// 入力チェック
        /// </summary>
        public override void InputCheck()
        {
            // A system type that matches no branch is not checked.
            if (Settings.IsTouchScreenSeries())
            {
                InputCheckForTouchScreen();
            }
            else if (Settings.IsCompliantSeries())
            {
                InputCheckForCompliant();
            }
            else if (Settings.IsBACnet())
            {
                InputCheckForBACnet();
            }
            else if (Settings.IsRemoteMonitor())
            {
                InputCheckForRemoteMonitor();
            }
            else if (Settings.IsSDCI())
            {
                InputCheckForWifiControl();
            }
        }

        /// <summary>
        /// 入力チェック(中規模タッチパネルシステム)
        /// </summary>
        private void InputCheckForTouchScreen()
        {
            var server = Settings.TargetServer();

            //IPアドレス
            CheckIPAddress(server);

            //サブネットマスク
            CheckSubnetMask(server);

            //デフォルトゲートウェイ
            CheckDefaultGateway(server);
        }

        /// <summary>
        /// 入力チェック(コンプライアントシリーズ)
        /// </summary>
        private void InputCheckForCompliant()
        {
            var server = Settings.TargetServer();

            //IPアドレス
            CheckIPAddress(server);

            //サブネットマスク
            CheckSubnetMask(server);

            //デフォルトゲートウェイ
            CheckDefaultGateway(server);
        }

        /// <summary>
        /// 入力チェック(BACnet通信インターフェース)
        /// </summary>
        private void InputCheckForBACnet()
        {
            var server = Settings.TargetServer();

            //IPアドレス
            CheckIPAddress(server);

            //サブネットマスク
            CheckSubnetMask(server, true);

            //デフォルトゲートウェイ
            CheckDefaultGateway(server);

            //BNIF以外の場合、専用セグメントチェック
            if (!Settings.IsBNIF())
            {
                // Only non-BNIF BACnet rejects addresses in the private segment.
                CheckPrivateSegment(server);
            }
        }

        /// <summary>
        /// 入力チェック(リモート監視システム)
        /// </summary>
        private void InputCheckForRemoteMonitor()
        {
            var server = Settings.TargetServer();

            //IPアドレス
            CheckIPAddress(server);

            //サブネットマスク
            CheckSubnetMask(server, true);

            //デフォルトゲートウェイ
            CheckDefaultGateway(server);

            //専用セグメントチェック
            CheckPrivateSegment(server);
        }

        /// <summary>
        /// 入力チェック(WiFi/ＥＭＳコントロール)
        /// </summary>
        private void InputCheckForWifiControl()
        {
            var server = Settings.TargetServer();

            // IPアドレス割り当てが「手動設定」に設定された場合のみ入力チェックを実施する
            if (server.AddressSettingType == SettingMethodType.Manual)
            {
                //IPアドレス
                CheckIPAddress(server);

                //サブネットマスク
                CheckSubnetMask(server, true);

                //デフォルトゲートウェイ
                CheckDefaultGateway(server);

                // DNS
                CheckDns(server);
            }
        }

        #region 共通チェックメソッド

        /// <summary>
        /// IPアドレスのチェック
        /// </summary>
        /// <param name="server"></param>
        private void CheckIPAddress(ServerSetting server)
        {
            IPAddress ip;

            // Format is checked first, then the range rule. ThrowInputException always throws, so
            // the range rule runs only on a parsable address. IPAddress.TryParse also accepts IPv6
            // and shortened IPv4 forms such as "10.1".
            if (!IPAddress.TryParse(server.IPAddress, out ip))
            {
                var message = GetMessage(MessageID.I00209, server.MasterName, Grid.GetColumn(ColumnAddress.IPAddressKey).Header.Caption);
                ThrowInputException(server, ColumnAddress.IPAddressKey, message);
            }

            if (!StringUtility.CheckValidIpAddress(server.IPAddress))
            {
                //W00218 G1～G5システム優先タイプの設定で顧客システム用のIPアドレスの範囲を入力しています。
                ThrowInputException(server, ColumnAddress.IPAddressKey, GetMessage(MessageID.I00218));
            }
        }

        /// <summary>
        /// サブネットマスクのチェック
        /// </summary>
        /// <param name="server"></param>
        private void CheckSubnetMask(ServerSetting server, bool requiredItem = false)
        {
            // Both failures throw ApplicationException only to reach the single catch, which
            // reports one invalid-value message for the mask column.
            try
            {
                // Removing dots makes a value of dots only, such as "...", count as blank.
                if (!requiredItem && string.IsNullOrEmpty(server.SubnetMask.Replace(".", string.Empty)))
                {
                    //値の設定の必須でない　かつ　必須項目が未入力の場合は通過する
                    return;
                }

                IPAddress mask;
                if (!IPAddress.TryParse(server.SubnetMask, out mask))
                {
                    //IPアドレス形式ではない場合
                    throw new ApplicationException();
                }

                if (!StringUtility.CheckValidSubnetMask(server.SubnetMask))
                {
                    //無効なサブネットマスク
                    throw new ApplicationException();
                }
            }
            catch (ApplicationException)
            {
                var message = GetMessage(MessageID.I00209, server.MasterName, Grid.GetColumn(ColumnAddress.SubnetMaskKey).Header.Caption);
                ThrowInputException(server, ColumnAddress.SubnetMaskKey, message);
            }
        }

        /// <summary>
        /// デフォルトゲートウェイ
        /// </summary>
        /// <param name="server"></param>
        private void CheckDefaultGateway(ServerSetting server, bool requiredItem = false)
        {
            try
            {
                if (!requiredItem && string.IsNullOrEmpty(server.DefaultGateway.Replace(".", string.Empty)))
                {
                    //値の設定の必須でない　かつ　必須項目が未入力の場合は通過する
                    return;
                }

                IPAddress gateway;
                if (!IPAddress.TryParse(server.DefaultGateway, out gateway))
                {
                    //IPアドレス形式ではない場合
                    throw new ApplicationException();
                }

                // The gateway is judged together with the server's IP address and subnet mask, and
                // only once its own format parses.
                if (!StringUtility.CheckValidDefaultGateway(server.IPAddress, server.SubnetMask, server.DefaultGateway))
                {
                    //無効なデフォルトゲートウェイ
                    throw new ApplicationException();
                }
            }
            catch (ApplicationException)
            {
                var message = GetMessage(MessageID.I00209, server.MasterName, Grid.GetColumn(ColumnAddress.DefaultGatewayKey).Header.Caption);
                ThrowInputException(server, ColumnAddress.DefaultGatewayKey, message);
            }
        }

        /// <summary>
        /// プロキシサーバーチェック
        /// </summary>
        /// <param name="server"></param>
        private void CheckInputProxy(ServerSetting server, bool requiredItem = false)
        {
            // As with the other optional fields, a value that is empty after removing dots passes.
            if (!requiredItem && string.IsNullOrEmpty(server.Proxy.Replace(".", string.Empty)))
            {
                //値の設定の必須でない　かつ　必須項目が未入力の場合は通過する
                return;
            }

            // The pattern is not anchored, so the value passes when any one character falls in the
            // listed ranges. These cover letters, digits, space and ASCII punctuation.
            if (!Regex.IsMatch(server.Proxy, "[a-zA-Z0-9 -/:-@\\[-\\`\\{-\\~]+"))
            {
                var message = GetMessage(MessageID.I00209, server.MasterName, Grid.GetColumn(ColumnAddress.ProxyKey).Header.Caption);
                ThrowInputException(server, ColumnAddress.ProxyKey, message);
            }
        }

        private void CheckDns(ServerSetting server, bool requiredItem = false)
        {
            if (!requiredItem && string.IsNullOrEmpty(server.Dns.Replace(".", string.Empty)))
            {
                //値の設定の必須でない　かつ　必須項目が未入力の場合は通過する
                return;
            }
            IPAddress ip;

            // DNS gets a format check only, with no range rule.
            if (!IPAddress.TryParse(server.Dns, out ip))
            {
                var message = GetMessage(MessageID.I00209, server.MasterName, Grid.GetColumn(ColumnAddress.DnsKey).Header.Caption);
                ThrowInputException(server, ColumnAddress.DnsKey, message);
            }
        }

        private void CheckPrivateSegment(ServerSetting server)
        {
            // The address is rejected, with I00266, when it lies in the private segment.
            if (StringUtility.CheckPrivateSegmentAddress(server.IPAddress))
            {
                ThrowInputException(server, ColumnAddress.IPAddressKey, GetMessage(MessageID.I00266));
            }
        }

        #endregion
        /// <summary>
        /// Always ends by throwing, so a failed check never returns to its caller.
        /// </summary>
        private void ThrowInputException(ServerSetting server, string columnKey, string message)
        {
            var column = Grid.GetColumn(columnKey);
            // Grid rows are matched to servers by position: row r belongs to
            // ServerSettings[r.Index]. The error uses that row's visible index, or 0 when no row
            // matches.
            var index = Grid.GetDataRows(false).FirstOrDefault(r => server.Equals(Settings.ServerSettings[r.Index]))
                .GetOrDefault(x => x.VisibleIndex, 0);
            throw new InadequateInputGridException(message, Grid, column.Index, index);
        }
    }
}
