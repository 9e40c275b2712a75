/*
 * Holds saved tree-node states. GetNodeExpanded takes the first entry whose NodeName matches the
 * TreeNode's Name by IsKeyword and returns its IsExpanded, passing false to GetOrDefault for the
 * case where no entry matches.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// ノードの状態のコレクション
    /// </summary>
    public class NodeStateCollection : List<NodeStateModel>
    {
        /// <summary>
        /// ノードの状態
        /// </summary>
        /// <param name="targetNode">ノード</param>
        public bool GetNodeExpanded(TreeNode targetNode)
        {
            return this.FirstOrDefault(x => x.NodeName.IsKeyword(targetNode.Name))
                .GetOrDefault(x => x.IsExpanded, false);
        }
    }
}
