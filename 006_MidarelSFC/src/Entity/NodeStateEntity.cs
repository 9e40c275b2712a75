/*
 * Maps tree-node names to and from a node's type, frequency, specification class and model number.
 * NodeName builds a name from Type and the other properties using the format constants. The string
 * constructor parses such a name back by testing, in order, for the top name, the "Hz/" separator,
 * and the Outdoor and Indoor prefixes. GetNodeData handles both prefixed forms and chooses between
 * a header node and an individual unit by looking for the ModelNo marker. The static Get...Name
 * helpers produce the same strings as NodeName for equipment and header nodes, so names built
 * there parse back through the constructor.
 */
using System;
using System.Globalization;
using System.Windows.Forms;

namespace Midarel.SFC.Entity
{
    /// <summary>
    ///     ノードの状態を示すEntityクラスです。
    /// </summary>
    public class NodeStateEntity
    {
        #region 定数

        // ノード名の書式
        private const string TopNodeName       = "frequency";       
        /// <summary>
        /// Equipment node format, so 60 and "ABC" give "60Hz/ABC". Formatted with empty arguments
        /// it yields the bare "Hz/" separator that the constructor searches for.
        /// </summary>
        private const string FrequencyNodeName = "{0}Hz/{1}";         
        /// <summary>
        /// Indoor header format, e.g. "Indoor60ABC". With empty arguments it gives the "Indoor"
        /// prefix that parsing tests with StartsWith.
        /// </summary>
        private const string IndoorNodeName    = "Indoor{0}{1}";      
        /// <summary>
        /// Same layout as IndoorNodeName with the "Outdoor" prefix. An individual outdoor unit
        /// appends the ModelNo suffix, e.g. "Outdoor60ABCModelNo12".
        /// </summary>
        private const string OutdoorNodeName   = "Outdoor{0}{1}";     
        /// <summary>
        /// Suffix for individual units. Formatted with an empty argument it becomes the "ModelNo"
        /// marker, and its presence makes GetNodeData pick the unit type over the header type.
        /// </summary>
        private const string ModelNodeName     = "ModelNo{0}";        
        /// <summary>
        /// Number of frequency characters read straight after the Outdoor/Indoor prefix, so parsing
        /// of those names expects the frequency written with exactly two digits. Equipment names
        /// instead take every character before "Hz/".
        /// </summary>
        private const int FrequencyLength      = 2;

        #endregion
        #region プロパティ

        /// <summary>
        ///     ノード名を取得、または設定します。
        /// </summary>
        public string NodeName
            => Type switch
               {
                    // タイプに合わせて文字列を作成する
                    TreeNodeType.Top         => TopNodeName,
                    TreeNodeType.Equipment   => string.Format(NumberFormatInfo.InvariantInfo, FrequencyNodeName, Frequency, Customer),
                    TreeNodeType.OutdoorTop  => string.Format(NumberFormatInfo.InvariantInfo, OutdoorNodeName, Frequency, Customer),
                    TreeNodeType.Outdoor     => string.Format(NumberFormatInfo.InvariantInfo, OutdoorNodeName, Frequency, Customer)
                                                + string.Format(NumberFormatInfo.InvariantInfo, ModelNodeName, ModelNo),
                    TreeNodeType.IndoorTop   => string.Format(NumberFormatInfo.InvariantInfo, IndoorNodeName, Frequency, Customer),
                    TreeNodeType.Indoor      => string.Format(NumberFormatInfo.InvariantInfo, IndoorNodeName, Frequency, Customer)
                                                + string.Format(NumberFormatInfo.InvariantInfo, ModelNodeName, ModelNo),
                    _                        => string.Empty
               };

        // トップのノード名
        public static string TopName => TopNodeName;

        // アウトドアか
        public bool IsOutdoor => Type == TreeNodeType.Outdoor;

        // インドアか
        public bool IsIndoor => Type == TreeNodeType.Indoor;

        // 窓を開けて強制運転することができる機器か
        public bool AvalableWindow => IsOutdoor || IsIndoor;

        // ノードが開いているか
        public bool IsExpanded => Node.IsExpanded;

        // TreeNodeオブジェクト
        public TreeNode Node { get; private set; }

        // ノードの種類
        public TreeNodeType Type { get; set; }

        // 周波数
        public int Frequency { get; set; }

        // 仕様区分
        public string Customer { get; set; }

        // 型番（機種IDと同じだけど）
        public int ModelNo { get; set; }

        #endregion
        #region コンストラクタ

        /// <summary>
        ///     インスタンスを初期化します。
        /// </summary>
        public NodeStateEntity() : this(string.Empty)
        {
        }

        /// <summary>
        ///     指定された<see cref="TreeNode"/>でインスタンスを初期化します。
        /// </summary>
        public NodeStateEntity(TreeNode node) : this(node.Name)
        {
            // Replaces the placeholder node created by the string constructor, so Node and
            // IsExpanded refer to the caller's tree node. node must not be null, because node.Name
            // is read first.
            Node = node;
        }

        /// <summary>
        ///     指定された文字列でインスタンスを初期化します。
        /// </summary>
        public NodeStateEntity(string inputNodeName)
        {
            // A detached placeholder node named after the input, so Node and IsExpanded are usable
            // for instances built from a string.
            Node = new TreeNode { Name = inputNodeName };
            // Reset before parsing. A name that matches none of the patterns below keeps these
            // zero/empty values, and Type stays at its default value.
            Frequency = 0;
            Customer = string.Empty;
            ModelNo = 0;

            // Checked first, so the exact top name "frequency" (in any case) is never tested
            // against the other patterns.
            if (inputNodeName.Equals(TopNodeName, StringComparison.OrdinalIgnoreCase))
            {
                // トップ
                Type = TreeNodeType.Top;
            }
            else if (inputNodeName.IndexOf(string.Format(NumberFormatInfo.InvariantInfo, FrequencyNodeName, string.Empty, string.Empty), StringComparison.OrdinalIgnoreCase) > 0)
            {
                // 周波数
                Type = TreeNodeType.Equipment;

                // With empty arguments the template is just "Hz/". The branch is entered only if
                // it occurs after at least one character, so the prefix taken below is never
                // empty.
                string template = string.Format(NumberFormatInfo.InvariantInfo, FrequencyNodeName, string.Empty, string.Empty);
                // Everything before "Hz/" is the frequency, so "60Hz/ABC" gives 60. A non-numeric
                // prefix makes int.Parse throw.
                Frequency       = int.Parse(inputNodeName.Substring(0, inputNodeName.IndexOf(template, StringComparison.OrdinalIgnoreCase)));
                // Everything after the separator is the specification class, "ABC" in the example.
                // It may be empty.
                Customer        = inputNodeName.Substring(inputNodeName.IndexOf(template, StringComparison.OrdinalIgnoreCase) + template.Length);
            }
            else if (inputNodeName.StartsWith(string.Format(NumberFormatInfo.InvariantInfo, OutdoorNodeName, string.Empty, string.Empty), StringComparison.OrdinalIgnoreCase))
            {
                // アウトドアトップ または アウトドア
                GetNodeData(inputNodeName, string.Format(NumberFormatInfo.InvariantInfo, OutdoorNodeName, string.Empty, string.Empty), TreeNodeType.Outdoor, TreeNodeType.OutdoorTop);
            }
            else if (inputNodeName.StartsWith(string.Format(NumberFormatInfo.InvariantInfo, IndoorNodeName, string.Empty, string.Empty), StringComparison.OrdinalIgnoreCase))
            {
                // インドアトップ または インドア
                GetNodeData(inputNodeName, string.Format(NumberFormatInfo.InvariantInfo, IndoorNodeName, string.Empty, string.Empty), TreeNodeType.Indoor, TreeNodeType.IndoorTop);
            }
        }

        #endregion
        #region メソッド

        /// <summary>
        /// The EquipmentEntity overloads just forward the entity's Frequency and Customer.
        /// </summary>
        public static string GetFrequencyName(Midarel.Entity.EquipmentEntity equipment)
            => GetFrequencyName(equipment.Frequency, equipment.Customer);

        /// <summary>
        /// Same string NodeName produces for an Equipment node, e.g. "60Hz/ABC".
        /// </summary>
        public static string GetFrequencyName(int frequency, string customer)
            => string.Format(NumberFormatInfo.InvariantInfo, FrequencyNodeName, frequency, customer);

        public static string GetOutdoorName(Midarel.Entity.EquipmentEntity equipment)
            => GetOutdoorName(equipment.Frequency, equipment.Customer);

        /// <summary>
        /// Header name for the outdoor group, equal to NodeName for an OutdoorTop node and parsed
        /// back to that type.
        /// </summary>
        public static string GetOutdoorName(int frequency, string customer)
            => string.Format(NumberFormatInfo.InvariantInfo, OutdoorNodeName, frequency, customer);

        public static string GetIndoorName(Midarel.Entity.EquipmentEntity equipment)
            => GetIndoorName(equipment.Frequency, equipment.Customer);

        /// <summary>
        /// Header name for the indoor group, equal to NodeName for an IndoorTop node.
        /// </summary>
        public static string GetIndoorName(int frequency, string customer)
            => string.Format(NumberFormatInfo.InvariantInfo, IndoorNodeName, frequency, customer);

        /// <summary>ノードに含まれるデータを取得します。</summary>
        private void GetNodeData(string inputNodeName, string template, TreeNodeType nodeType) => GetNodeData(inputNodeName, template, TreeNodeType.Top, nodeType);

        /// <summary>ノードに含まれるデータを取得します。</summary>
        private void GetNodeData(string inputNodeName, string template, TreeNodeType modelType, TreeNodeType headerType)
        {
            // The "ModelNo" marker that separates the specification class from the model number in
            // unit names.
            var modeTemplate = string.Format(NumberFormatInfo.InvariantInfo, ModelNodeName, string.Empty);
            // Reads the two characters after the prefix: "Outdoor60ABCModelNo12" with template
            // "Outdoor" gives 60.
            Frequency        = int.Parse(inputNodeName.Substring(template.Length, FrequencyLength));
            // Takes everything after the first occurrence of the frequency digits, here
            // "ABCModelNo12". For a unit this still contains the model suffix, which is trimmed
            // below.
            Customer         = inputNodeName.Substring(inputNodeName.IndexOf(Frequency.ToString(), StringComparison.OrdinalIgnoreCase) + FrequencyLength);

            // A found marker means an individual unit. Because the name starts with the prefix,
            // the marker can never sit at index 0.
            if (inputNodeName.IndexOf(modeTemplate, StringComparison.OrdinalIgnoreCase) > 0)
            {
                // 個別機
                Type     = modelType;
                // The digits after the marker, 12 in the example. int.Parse throws if they are not
                // numeric.
                ModelNo  = int.Parse(inputNodeName.Substring(inputNodeName.IndexOf(modeTemplate, StringComparison.OrdinalIgnoreCase) + modeTemplate.Length));
                // Cuts the suffix off, leaving "ABC". Without a marker, e.g. "Outdoor60ABC", the
                // else branch keeps Customer "ABC" and sets the header type.
                Customer = Customer.Substring(0, Customer.IndexOf(modeTemplate, StringComparison.OrdinalIgnoreCase));
            }
            else
            {
                // アウトドアトップ または インドアトップ
                Type = headerType;
            }
        }

        #endregion
    }
}
