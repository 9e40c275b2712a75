using System;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using VALRIVIA.Framework.Globalization.Localizer;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
    /// メッセージ ボックスを使用して文字を表示します。
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class MessageManager
	{
        private Form _owner;
		private ResourceCollection _resource;

		/// <summary>
		/// リソース エンティティのコレクションを取得または設定します。
		/// </summary>
		public ResourceCollection Resource
		{
			get { return this._resource; }
			set
			{
				this._resource = value;
				if (this._resource != null)
				{
					// Lookups by message number search this collection after sorting, so the
					// collection is sorted whenever it is assigned here.
					this._resource.Sort();
				}
			}
		}

        /// <summary>
        /// メッセージ ボックスを表示させるウィンドウを指定せずに、<see cref="MessageManager"/> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public MessageManager()
            : this(null, null)
        { }

        /// <summary>
        /// メッセージ ボックスを表示させるウィンドウを指定して、<see cref="MessageManager"/> クラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="owner">メッセージ ボックスを表示させるウィンドウ</param>
        public MessageManager(Form owner)
            : this(owner, null)
        { }

        /// <summary>
		/// リソースをコレクションを指定して、<see cref="MessageManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="resource">リソース エンティティのコレクション</param>
		public MessageManager(Form owner, ResourceCollection resource)
		{
            this._owner = owner;
			// Assigned through Resource, so a collection passed to the constructor
			// is sorted here.
			this.Resource = resource;
		}

        /// <summary>
        /// 指定したメッセージ番号のメッセージ ボックスを表示して、<see cref="DialogResult"/> 値の 1 つを返します。
        /// </summary>
        /// <param name="no">表示するメッセージ番号</param>
        /// <returns>次のいずれかの <see cref="DialogResult"/> 値 
        /// <see cref="DialogResult.OK"/> 値。
        /// ユーザーが [OK] ボタンをクリックしました。
        /// </returns>
        public DialogResult Show(int no)
        {
            return this.Show(no, MessageBoxButtons.OK);
        }

        /// <summary>
        /// 指定したメッセージ番号のメッセージとボタンを表示するメッセージ ボックスを表示して、<see cref="DialogResult"/> 値の 1 つを返します。
        /// </summary>
        /// <param name="no">表示するメッセージ番号</param>
        /// <param name="buttons">表示する <see cref="MessageBoxButtons"/> 値の 1 つ</param>
        /// <returns>次のいずれかの <see cref="DialogResult"/> 値 
        /// <see cref="DialogResult.OK"/> 値。
        /// ユーザーが [OK] ボタンをクリックしました。
        /// </returns>
        public DialogResult Show(int no, MessageBoxButtons buttons)
        {
            return this.Show(no, buttons, MessageBoxIcon.None);
        }

        /// <summary>
        /// 指定したメッセージ番号のメッセージ、ボタン、およびアイコンを表示するメッセージ ボックスを表示して、<see cref="DialogResult"/> 値の 1 つを返します。
        /// </summary>
        /// <param name="no">表示するメッセージ番号</param>
        /// <param name="buttons">表示する <see cref="MessageBoxButtons"/> 値の 1 つ</param>
        /// <param name="icon">表示する <see cref="MessageBoxIcon"/> 値の 1 つ</param>
        /// <returns>次のいずれかの <see cref="DialogResult"/> 値 
        /// <see cref="DialogResult.OK"/> 値。
        /// ユーザーが [OK] ボタンをクリックしました。
        /// </returns>
        public DialogResult Show(int no, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return this.Show(no, buttons, icon, MessageBoxDefaultButton.Button1);
        }

        /// <summary>
        /// 指定したメッセージ番号のメッセージ、ボタン、およびアイコンを表示するメッセージ ボックスを表示して、<see cref="DialogResult"/> 値の 1 つを返します。
        /// </summary>
        /// <param name="no">表示するメッセージ番号</param>
        /// <param name="buttons">表示する <see cref="MessageBoxButtons"/> 値の 1 つ</param>
        /// <param name="icon">表示する <see cref="MessageBoxIcon"/> 値の 1 つ</param>
        /// <param name="defaultButton">既定のボタンとして受け付ける <see cref="MessageBoxDefaultButton"/> 値の 1 つ</param>
        /// <returns>次のいずれかの <see cref="DialogResult"/> 値 
        /// <see cref="DialogResult.OK"/> 値。
        /// ユーザーが [OK] ボタンをクリックしました。
        /// </returns>
        public DialogResult Show(int no, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            // 表示するメッセージを取得
            string message = this.GetMessage(no);

            // メッセージボックスを表示して DialogResult を返す
            DialogResult result;
            if (this._owner != null)
            {
                // With an owner the box is modal to that window and takes its title bar text as
                // caption.
                result = MessageBox.Show(this._owner, message, this._owner.Text, buttons, icon, defaultButton);
            }
            else
            {
                // Without an owner the box gets an empty caption.
                result = MessageBox.Show(message, string.Empty, buttons, icon, defaultButton);
            }
            return result;
        }

		/// <summary>
		/// 指定したメッセージ番号のメッセージを返します。
		/// </summary>
		/// <param name="no">検索するメッセージ番号</param>
		public string GetMessage(int no)
		{
            // 表示するメッセージ
            string message = string.Empty;

            // メッセージを設定する
            if (this.Resource != null)
            {
                // The number is wrapped in a search key; a missing number yields null and the
                // message stays empty.
                ResourceEntity entity = this.Resource.GetResourceEntity(new ResourceEntity(no));
                if (entity != null)
                {
                    message = entity.Text;
                }
            }
            // Returns an empty string when no resource collection is set or the number is not
            // found, so callers show an empty box rather than fail.
            return message;
		}

        /// <summary>
        /// 指定したメッセージ番号のメッセージを返します。
        /// </summary>
        /// <param name="no">検索するメッセージ番号</param>
        /// <param name="args">要求された形式のオブジェクト配列にフォーマットされる複合書式設定文字列</param>
        /// <returns></returns>
        public string GetMessage(int no, params object[] args)
        {
            string result = string.Empty;
            string message = this.GetMessage(no);
            // Formatting is skipped for an empty or missing message, so placeholders only apply to
            // a found text; a message with more placeholders than args throws FormatException.
            if (!string.IsNullOrEmpty(message))
            {
                result = String.Format(message, args);
            }
            return result;
        }
    }
}
