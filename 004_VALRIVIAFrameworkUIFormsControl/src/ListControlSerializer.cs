/*
 * Designer code serializer for AbstractListControl. It hands the work to the serializer of the
 * control's base type, UserControl, and when the output is a statement collection it puts two
 * comment lines in front of it.
 */
using System;
using System.CodeDom;
using System.ComponentModel.Design.Serialization;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	public class ListControlSerializer : CodeDomSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object value)
		{
			// Asking for the serializer of the base type, not of the list control that names this
			// class, returns the standard serializer rather than this one again.
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(AbstractListControl).BaseType, typeof(CodeDomSerializer));

			return baseSerializer.Deserialize(manager, value);
		}

		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(AbstractListControl).BaseType, typeof(CodeDomSerializer));

			object codeObject = baseSerializer.Serialize(manager, value);

			if (codeObject is CodeStatementCollection)
			{
				string commentText = "このコメントはカスタム シリアライザによって追加されました。 " + DateTime.Now.ToLongDateString();
				CodeStatementCollection statements = (CodeStatementCollection)codeObject;
				statements.Insert(0, new CodeCommentStatement(commentText));
				// Inserting at 0 twice leaves the empty comment first, followed by the text
				// comment.
				statements.Insert(0, new CodeCommentStatement(string.Empty));

				SerializeToExpression(manager, value);
			}
			return codeObject;
		}
	}
}
