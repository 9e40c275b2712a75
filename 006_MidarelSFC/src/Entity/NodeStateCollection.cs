using Midarel.Entity;
using Midarel.SFC.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Midarel.SFC.Entity
{
    /// <summary>
    ///マスターメンテナンスツリーノードの展開状態を管理するエンティティクラス
    /// </summary>
    public class NodeStateCollection : List<NodeStateEntity>
    {
        /// <summary>
        /// 指定ノードの展開状態を取得
        /// </summary>
        /// <param name="targetNode">対象機種</param>
        public bool GetNodeExpanded(System.Windows.Forms.TreeNode targetNode)
        {
            //該当モデルがおなじものを検索
            var findExpanded = this.FirstOrDefault(x => x.NodeName.Equals(targetNode.Name, StringComparison.OrdinalIgnoreCase));

            //取得	false:見つからなかったので”非展開”、あるいは、見つかって”非展開でもOK”なら、IsExpanded
            return findExpanded.GetOrDefault(x => x.IsExpanded, false);
        }
    }
}
