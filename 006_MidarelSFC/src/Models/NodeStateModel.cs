/*
 * Converts tree node names to and from the values they encode. Names are built from templates: the
 * top node "frequency", frequency nodes such as "50Hz/JP", header nodes such as "Outdoor50JP" or
 * "Indoor50JP", and model nodes that add "ModelNo3" to a header name. The string constructor
 * parses a name back into Type, Frequency, Customer and ModelNo, NodeName rebuilds the name from
 * those values, and the static helpers build names from an equipment entity or raw values. Parsing
 * and building share the same templates, so any change to a template affects both directions.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models {

    /// <summary>
    /// ツリーのノードに対するモデルクラスです。
    /// </summary>
    public class NodeStateModel {

        #region 定数

        /// <summary>
        /// Top Node key
        /// </summary>
        private const string TopNodeName = "frequency";

        /// <summary>
        /// 周波数 Node template
        /// </summary>
        private const string FrequencyNodeName = "{0}Hz/{1}";

        /// <summary>
        /// 屋内機 Node template
        /// </summary>
        private const string IndoorNodeName = "Indoor{0}{1}";

        /// <summary>
        /// 屋外機 Node template
        /// </summary>
        private const string OutdoorNodeName = "Outdoor{0}{1}";

        /// <summary>
        /// 機種No Node template
        /// </summary>
        private const string ModelNodeName = "ModelNo{0}";

        /// <summary>
        /// 周波数の文字数
        /// </summary>
        private const int FrequencyLength = 2;

        #endregion 定数

        #region プロパティ

        /// <summary>
        /// ノードの名前を取得します。
        /// </summary>
        public string NodeName {
            get {
                // With Frequency 50 and Customer "JP", for example, Equipment gives "50Hz/JP",
                // OutdoorTop gives "Outdoor50JP" and Outdoor with ModelNo 3 gives
                // "Outdoor50JPModelNo3". The invariant culture keeps the numbers free of culture
                // formatting, and any other type gives an empty string.
                switch (Type) {
                    case TreeNodeType.Top:
                        return TopNodeName;

                    case TreeNodeType.Equipment:
                        return string.Format(CultureInfo.InvariantCulture, FrequencyNodeName, Frequency, Customer);

                    case TreeNodeType.OutdoorTop:
                        return string.Format(CultureInfo.InvariantCulture, OutdoorNodeName, Frequency, Customer);

                    case TreeNodeType.Outdoor:
                        return string.Format(CultureInfo.InvariantCulture, OutdoorNodeName, Frequency, Customer) +
                               string.Format(CultureInfo.InvariantCulture, ModelNodeName, ModelNo);

                    case TreeNodeType.IndoorTop:
                        return string.Format(CultureInfo.InvariantCulture, IndoorNodeName, Frequency, Customer);

                    case TreeNodeType.Indoor:
                        return string.Format(CultureInfo.InvariantCulture, IndoorNodeName, Frequency, Customer) +
                               string.Format(CultureInfo.InvariantCulture, ModelNodeName, ModelNo);

                    default:
                        return string.Empty;
                }
            }
        }

        /// <summary>
        /// トップのノード名を取得します。
        /// </summary>
        public static string TopName => TopNodeName;

        /// <summary>
        /// 屋外機かどうかのフラグを取得します。
        /// </summary>
        public bool IsOutdoor => Type == TreeNodeType.Outdoor;

        /// <summary>
        /// 屋内機かどうかのフラグを取得します。
        /// </summary>
        public bool IsIndoor => Type == TreeNodeType.Indoor;

        /// <summary>
        /// 作業ウィンドウを起動させることができるかどうかを取得します。
        /// </summary>
        public bool AvalableWindow => IsOutdoor || IsIndoor;

        /// <summary>
        /// 展開されているかどうかを取得します。
        /// </summary>
        public bool IsExpanded => Node.IsExpanded;

        #endregion プロパティ

        /// <summary>
        /// ツリーノードを取得します。
        /// </summary>
        public TreeNode Node { get; private set; }

        /// <summary>
        /// ツリーの種類を取得または設定します。
        /// </summary>
        public TreeNodeType Type { get; set; }

        /// <summary>
        /// 周波数を取得または設定します。
        /// </summary>
        public int Frequency { get; set; }

        /// <summary>
        /// 仕向地を取得または設定します。
        /// </summary>
        public string Customer { get; set; }

        /// <summary>
        /// 機種Noを取得または設定します。
        /// </summary>
        public int ModelNo { get; set; }

        /// <summary>
        /// 初期化を行います。
        /// </summary>
        public NodeStateModel() : this(string.Empty) {
        }

        /// <summary>
        /// 初期化を行います。
        /// </summary>
        /// <param name="node">ノード</param>
        public NodeStateModel(TreeNode node) : this(node.Name) {
            // The delegated constructor has already parsed the name and created a new node; this
            // line replaces that node with the given one, so IsExpanded reflects the real tree.
            Node = node;
        }

        /// <summary>
        /// 初期化を行います。
        /// </summary>
        /// <param name="inputNodeName">ノードの名称</param>
        public NodeStateModel(string inputNodeName) {
            // A new unattached node carries the name, so Node is never null even when no tree node
            // was given.
            Node = new TreeNode() {
                Name = inputNodeName
            };
            Frequency = 0;
            Customer = string.Empty;
            ModelNo = 0;

            var nodeName = inputNodeName;
            // The checks run in this order: the top key, then the "Hz/" separator anywhere in the
            // name, then the Outdoor prefix, then the Indoor prefix. A name matching none of them
            // keeps Type at its default, with zero numbers and an empty customer.
            if (nodeName.IsKeyword(TopNodeName)) {
                Type = TreeNodeType.Top;
            } else if (nodeName.HasKeyIndexOf(string.Format(FrequencyNodeName, string.Empty, string.Empty))) {
                // 周波数
                Type = TreeNodeType.Equipment;
                // Formatting the template with empty arguments leaves only its literal part,
                // "Hz/".
                var item = string.Format(FrequencyNodeName, string.Empty, string.Empty);
                // The text before the separator is the frequency and the text after it is the
                // customer; "60Hz/EU", for example, gives Frequency 60 and Customer "EU". A
                // non-numeric prefix makes int.Parse throw FormatException.
                Frequency = int.Parse(nodeName.Substring(0, nodeName.IndexOf(item, StringComparison.OrdinalIgnoreCase)));
                Customer = nodeName.Substring(nodeName.IndexOf(item, StringComparison.OrdinalIgnoreCase) + item.Length);
            } else if (nodeName.IsKeyStart(string.Format(OutdoorNodeName, string.Empty, string.Empty))) {
                // 屋外機
                GetNodeData(nodeName, string.Format(OutdoorNodeName, string.Empty, string.Empty), TreeNodeType.Outdoor,
                    TreeNodeType.OutdoorTop);
            } else if (nodeName.IsKeyStart(string.Format(IndoorNodeName, string.Empty, string.Empty))) {
                // 屋内機
                GetNodeData(nodeName, string.Format(IndoorNodeName, string.Empty, string.Empty), TreeNodeType.Indoor,
                    TreeNodeType.IndoorTop);
            }
        }

        /// <summary>
        /// 周波数のノード名を取得します。
        /// </summary>
        /// <param name="equipment">機種</param>
        /// <returns>ノード名</returns>
        public static string GetFrequencyName(EquipmentEntity equipment) {
            return GetFrequencyName(equipment.Frequency, equipment.Customer);
        }

        /// <summary>
        /// Builds the same text that NodeName returns for an Equipment node with these values, so a
        /// node found by this name parses back to them.
        /// </summary>
        public static string GetFrequencyName(int frequency, string customer) {
            return string.Format(CultureInfo.InvariantCulture, FrequencyNodeName, frequency, customer);
        }

        /// <summary>
        /// 屋外機のノード名を取得します。
        /// </summary>
        /// <param name="equipment">機種</param>
        /// <returns>ノード名</returns>
        public static string GetOutdoorName(EquipmentEntity equipment) {
            return GetOutdoorName(equipment.Frequency, equipment.Customer);
        }

        /// <summary>
        /// Gives the header name without a model suffix, which parses back as OutdoorTop.
        /// </summary>
        public static string GetOutdoorName(int frequency, string customer) {
            return string.Format(CultureInfo.InvariantCulture, OutdoorNodeName, frequency, customer);
        }

        /// <summary>
        /// 屋内機のノード名を取得します。
        /// </summary>
        /// <param name="equipment">機種</param>
        /// <returns>ノード名</returns>
        public static string GetIndoorName(EquipmentEntity equipment) {
            return GetIndoorName(equipment.Frequency, equipment.Customer);
        }

        public static string GetIndoorName(int frequency, string customer) {
            return string.Format(CultureInfo.InvariantCulture, IndoorNodeName, frequency, customer);
        }

        /// <summary>
        /// Node情報を取得します。
        /// </summary>
        /// <param name="inputNodeName">ノード名</param>
        /// <param name="template">テンプレート名</param>
        /// <param name="nodeType">ツリー種類</param>
        private void GetNodeData(string inputNodeName, string template, TreeNodeType nodeType) {
            // Forwards to the four-argument form, with Top as the type used when the name contains
            // a model number.
            GetNodeData(inputNodeName, template, TreeNodeType.Top, nodeType);
        }

        /// <summary>
        /// Node情報を取得します。
        /// </summary>
        /// <param name="inputNodeName">ノード名</param>
        /// <param name="template">テンプレート名</param>
        /// <param name="modelType">機種ノード種別</param>
        /// <param name="headerType">ヘッダーノード種別</param>
        private void GetNodeData(string inputNodeName, string template, TreeNodeType modelType, TreeNodeType headerType) {
            // Formatting with an empty argument leaves "ModelNo", the marker that separates the
            // customer from the model number.
            var item = string.Format(ModelNodeName, string.Empty);
            // The frequency is read as exactly two characters right after the prefix;
            // "Outdoor50JPModelNo3", for example, gives 50. A name too short for this throws
            // ArgumentOutOfRangeException, and non-digits throw FormatException.
            Frequency = int.Parse(inputNodeName.Substring(template.Length, FrequencyLength));
            // The customer is everything after the first occurrence of the frequency digits, so in
            // the example it is "JPModelNo3" at this point.
            Customer = inputNodeName.Substring(inputNodeName.IndexOf(Frequency.ToString(), StringComparison.OrdinalIgnoreCase) + FrequencyLength);

            // Without "ModelNo", the name is a header such as "Outdoor50JP": Type becomes the
            // header type and ModelNo stays 0.
            if (inputNodeName.HasKeyIndexOf(item)) {
                // 機種
                Type = modelType;
                // The digits after "ModelNo" become the model number, 3 in the example.
                ModelNo = int.Parse(inputNodeName.Substring(inputNodeName.IndexOf(item, StringComparison.OrdinalIgnoreCase) + item.Length));
                // The customer is cut just before "ModelNo", which turns "JPModelNo3" into "JP".
                Customer = Customer.Substring(0, Customer.IndexOf(item, StringComparison.OrdinalIgnoreCase));
            } else {
                // 屋外機/屋内機
                Type = headerType;
            }
        }
    }
}
