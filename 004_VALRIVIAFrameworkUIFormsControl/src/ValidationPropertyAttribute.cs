using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 検証コントロールによって検証されるプロパティを示すクラスを定義します。
    /// </summary>
    public class ValidationPropertyAttribute : System.Attribute
    {
        /// <summary>
        /// The name is matched against TypeDescriptor properties, so it must be spelled exactly as
        /// the public property.
        /// </summary>
        private string _name;

        /// <summary>
        /// プロパティの名前を文字列型で表す値を取得します。
        /// </summary>
        /// <value>プロパティの名前</value>
        public string Name
        {
            get { return _name; }
        }

        /// <summary>
        /// パブリック プロパティの値を、検証コントロールが検証に使用できるよう指定します。
        /// </summary>
        /// <param name="name">プロパティの名前（文字列）</param>
        public ValidationPropertyAttribute(string name)
        {
            _name = name;
        }
    }
}
