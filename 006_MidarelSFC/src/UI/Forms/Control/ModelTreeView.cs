/*
 * Shows equipment as a tree under one top node: a node per equipment keyed by its frequency name,
 * outdoor and indoor group nodes under it, and a node per unit. SetValue rebuilds everything below
 * the top node from Equipments and reads texts from MessageManager, so both properties must be set
 * first. When a node name is passed, the expansion state of every node is captured before the
 * rebuild, reapplied afterwards, and the named node is reselected. Tags hold the equipment, the
 * frequency name or the unit item, and the selection properties test them.
 */
using System;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 機種ツリービューコントロール用のクラスです。
    /// </summary>
    public class ModelTreeView : TreeView
    {

        #region Public プロパティ

        /// <summary>
        /// メッセージマネージャーを取得または設定します。
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public MessageManager MessageManager { get; set; }

        /// <summary>
        /// 機器情報を取得または設定します。
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public EquipmentCollection Equipments { get; set; }

        /// <summary>
        /// 外機表示名を取得します。
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public string OutdoorDisplayName
        {
            get
            {
                // Read from MessageManager on every access, so it throws if MessageManager has not
                // been set.
                return MessageManager.GetMessage(MessageID.ModelTreeOutdoorName);
            }
        }

        /// <summary>
        /// 室内機表示名を取得します。
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public string IndoorDisplayName
        {
            get
            {
                return MessageManager.GetMessage(MessageID.ModelTreeIndoorName);
            }
        }

        /// <summary>
        /// ノード選択時
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool Selected
        {
            get
            {
                return SelectedNode != null;
            }
        }

        /// <summary>
        /// トップ機種選択時
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool TopSelected
        {
            get
            {
                // True for any root node; SetValue adds only one root, the top node.
                return Selected && SelectedNode.Parent == null;
            }
        }

        /// <summary>
        /// タグ情報を保持しているかどうか
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool HasSelectTag
        {
            get
            {
                // The top node made by SetValue has no tag, while every node built under it has
                // one, so this is false only for the top node among those.
                return Selected && SelectedNode.Tag != null;
            }
        }

        /// <summary>
        /// 親のタグ情報を保持しているかどうか
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool HasSelectParentTag
        {
            get
            {
                // True for group nodes and unit nodes, whose parents carry a tag; false for the
                // top node and for equipment nodes, whose parent is the untagged top.
                return Selected && SelectedNode.Parent != null && SelectedNode.Parent.Tag != null;
            }
        }

        #endregion

        #region Public メソッド

        /// <summary>
        /// ツリーコントロールに値を設定します。
        /// </summary>
        /// <param name="selectedNodeName">選択しているノード名</param>
        public void SetValue(string selectedNodeName = "")
        {
            // BeginUpdate is paired with EndUpdate in finally so drawing resumes even if the
            // rebuild throws.
            try
            {
                BeginUpdate();
                // The first call creates the top node; later calls reuse it and only replace its
                // children.
                if (0 == Nodes.Count) Nodes.Add(NodeStateEntity.TopName, MessageManager.GetMessage(MessageID.ModelTreeDefaultName));
                Enabled = true;
                // The top node is selected before its children are cleared, so the selection never
                // refers to a removed node.
                SelectedNode = Nodes[0];

                // ノードの状態をストアする
                var nodeStates = string.IsNullOrEmpty(selectedNodeName) ? new NodeStateCollection() : GetAllNodeState();

                //　ノードをクリアする
                GetTreeNode().Nodes.Clear();

                // 機種名をセットする
                Equipments.Items.Iterate((e) => { SetTreeModelNo(e, nodeStates); });

                // With no name, the captured state collection is empty, so the tree only shows the
                // top node expanded with its equipment nodes.
                if (string.IsNullOrEmpty(selectedNodeName))
                {
                    SelectedNode = Nodes[0];
                    Nodes[0].Expand();
                }
                else
                {
                    // GetTreeNode returns null when no node has that name, which leaves nothing
                    // selected; expansion is still restored.
                    SelectedNode = GetTreeNode(selectedNodeName, Nodes[0]);
                    SetAllNodeExpanded(nodeStates);
                }
            }
            finally
            {
                // Always runs, matching the BeginUpdate above.
                EndUpdate();
            }
        }

        /// <summary>
        /// ツリーで選択している項目を取得します。
        /// </summary>
        /// <returns>ツリーでの選択状態</returns>
        public NodeStateEntity GetSelectNodeState()
        {
            // Returns null when nothing is selected or the top node is selected.
            if (!HasSelectTag)
            {
                return null;
            }

            return new NodeStateEntity(SelectedNode);
        }

        /// <summary>
        /// ツリー先頭のノードを取得します。
        /// </summary>
        public TreeNode GetTreeNode()
        {
            // Indexes Nodes[0], so the tree needs at least one root node; calling SetValue first
            // makes one.
            return GetTreeNode(NodeStateEntity.TopName, Nodes[0]);
        }

        /// <summary>
        /// 指定したノードを取得します。
        /// </summary>
        /// <param name="targetNodeName">指定ノード名</param>
        public TreeNode GetTreeNode(string targetNodeName)
        {
            return GetTreeNode(targetNodeName, Nodes[0]);
        }
        #endregion

        #region Private メソッド

        /// <summary>
        /// 指定したノードを取得します。
        /// </summary>
        /// <param name="targetNodeName">指定ノード名</param>
        /// <param name="targetNodes">ツリービューノード</param>
        /// <returns></returns>
        private TreeNode GetTreeNode(string targetNodeName, TreeNode targetNodes)
        {
            // A null or empty name returns null without searching.
            if (string.IsNullOrEmpty(targetNodeName)) return null;
            // Names match case-insensitively and the search is depth-first, checking a node before
            // its children, so with duplicate names the first in tree order wins; for example a
            // root named "Top" is returned for "TOP" before any child is visited.
            if (targetNodes.Name.Equals(targetNodeName, StringComparison.OrdinalIgnoreCase)) return targetNodes;

            foreach (TreeNode node in targetNodes.Nodes)
            {
                var resultNode = GetTreeNode(targetNodeName, node);
                if (null != resultNode) return resultNode;
            }

            return null;
        }

        /// <summary>
        /// ツリーノード表示状態情報を取得します
        /// </summary>
        /// <returns>保持しているノード情報</returns>
        private NodeStateCollection GetAllNodeState()
        {
            // The list holds the top node first, then every descendant in the same depth-first
            // order as the search.
            var collection = new NodeStateCollection();

            var topNode = GetTreeNode();
            collection.Add(new NodeStateEntity(topNode));
            GetAllNodeState(topNode, collection);

            return collection;
        }

        /// <summary>
        /// ツリーノードの表示状態を全て保存します。
        /// </summary>
        /// <param name="targetNodes">設定するノード</param>
        /// <param name="nodeStates">格納するリスト</param>
        private void GetAllNodeState(TreeNode targetNodes, NodeStateCollection nodeStates)
        {
            foreach (TreeNode node in targetNodes.Nodes)
            {
                nodeStates.Add(new NodeStateEntity(node));
                GetAllNodeState(node, nodeStates);
            }
        }

        /// <summary>
        /// ツリーに機種の情報を格納します。
        /// </summary>
        /// <param name="equipment">格納する機種情報</param>
        /// <param name="nodeStates">ツリーの表示状態</param>
        private void SetTreeModelNo(EquipmentEntity equipment, NodeStateCollection nodeStates)
        {
            // ツリーの先頭ノードを取得
            var topNode = GetTreeNode();

            // 機種名のノードを作成
            string frequencyName = NodeStateEntity.GetFrequencyName(equipment);
            // Text and name are both the frequency name, so SetValue can reselect this node by
            // passing that name.
            var frequencyNode = new TreeNode(frequencyName);
            frequencyNode.Name = frequencyName;
            // The equipment in the tag is what HasSelectTag and GetSelectNodeState report for this
            // node.
            frequencyNode.Tag = equipment;
            topNode.Nodes.Add(frequencyNode);

            // Group nodes are tagged with the frequency name string, not the equipment, so a
            // caller reading the tag must check its type.
            var outdoorNode = new TreeNode(OutdoorDisplayName) { Tag = frequencyName };
            var indoorNode = new TreeNode(IndoorDisplayName) { Tag = frequencyName };
            // Names come from NodeStateEntity so they match the names used for reselection and
            // restored expansion.
            outdoorNode.Name = NodeStateEntity.GetOutdoorName(equipment);
            indoorNode.Name = NodeStateEntity.GetIndoorName(equipment);
            frequencyNode.Nodes.Add(outdoorNode);
            frequencyNode.Nodes.Add(indoorNode);

            // Each outdoor and indoor item gets its own node, named from its No and tagged with
            // the item itself.
            equipment.Outdoor.Iterate((item) => { SetNewTreeNode(TreeNodeType.Outdoor, equipment, item.No, item, nodeStates, outdoorNode.Nodes); });
            equipment.Indoor.Iterate((item) => { SetNewTreeNode(TreeNodeType.Indoor, equipment, item.No, item, nodeStates, indoorNode.Nodes); });
        }

        /// <summary>
        /// ツリーノードを作成します。
        /// </summary>
        /// <param name="nodeType">ツリーノード種別</param>
        /// <param name="equipment">機器情報</param>
        /// <param name="tagData">タグに入れるデータ</param>
        /// <param name="nodeStates">チェックしているノードの状態を保持するクラス</param>
        /// <param name="addNode">ノード追加対象</param>
        private void SetNewTreeNode(TreeNodeType nodeType, EquipmentEntity equipment, object tagData, NodeStateCollection nodeStates, TreeNodeCollection addNode)
        {
            // Passes model number 0 for nodes that have no number of their own.
            SetNewTreeNode(nodeType, equipment, 0, tagData, nodeStates, addNode);
        }

        /// <summary>
        /// ツリーノードを作成します。
        /// </summary>
        /// <param name="nodeType">ツリーノード種別</param>
        /// <param name="equipment">機器情報</param>
        /// <param name="modelNo">No</param>
        /// <param name="tagData">タグに入れるデータ</param>
        /// <param name="nodeStates">チェックしているノードの状態を保持するクラス</param>
        /// <param name="addNode">ノード追加対象</param>
        private void SetNewTreeNode(TreeNodeType nodeType, EquipmentEntity equipment, int modelNo, object tagData, NodeStateCollection nodeStates, TreeNodeCollection addNode)
        {
            // Built only to derive the node name, from type, frequency, customer and model number,
            // in the same way as other named lookups.
            var nodeState = new NodeStateEntity()
            {
                Type = nodeType,
                Frequency = equipment.Frequency,
                Customer = equipment.Customer,
                ModelNo = modelNo
            };

            var node = new TreeNode()
            {
                Tag = tagData,
                Name = nodeState.NodeName,
            };

            // Only Outdoor and Indoor types look up a model name; any other type keeps an empty
            // text and falls back below.
            switch (nodeType)
            {
                case TreeNodeType.Outdoor:
                    // The text comes from the model found for this number; an empty result falls
                    // back below.
                    node.Text = equipment.GetOutdoorModel(modelNo, false).GetOrDefault(x => x.Name);
                    break;
                case TreeNodeType.Indoor:
                    node.Text = equipment.GetIndoorModel(modelNo, false).GetOrDefault(x => x.Name);
                    break;
            }

            // Keeps every unit node visible with a label even when no model name was found.
            if (string.IsNullOrEmpty(node.Text)) node.Text = MessageManager.GetMessage(MessageID.NoSelectedName);
            addNode.Add(node);
        }

        /// <summary>
        /// ツリーノードを再展開します。
        /// </summary>
        /// <param name="nodeStates">ツリーノードの状態</param>
        private void SetAllNodeExpanded(NodeStateCollection nodeStates)
        {
            var topNode = GetTreeNode();
            // The top node is expanded only when the captured states say it was expanded before
            // the rebuild.
            if (nodeStates.GetNodeExpanded(topNode))
            {
                //　トップノードなら開く
                topNode.Expand();
            }

            SetAllNodeExpanded(topNode, nodeStates);
        }

        /// <summary>
        /// ツリーノードを再展開します。
        /// </summary>
        /// <param name="targetNodes">設定するノード</param>
        /// <param name="nodeStates">ツリーノードの表示状態</param>
        private void SetAllNodeExpanded(TreeNode targetNodes, NodeStateCollection nodeStates)
        {
            foreach (TreeNode node in targetNodes.Nodes)
            {
                // Each node is checked against the captured states and then its children are
                // visited, reaching every depth under the top node.
                if (nodeStates.GetNodeExpanded(node)) node.Expand();
                SetAllNodeExpanded(node, nodeStates);
            }
        }

        #endregion
    }
}
