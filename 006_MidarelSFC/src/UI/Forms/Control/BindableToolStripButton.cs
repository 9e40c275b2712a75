/*
 * Makes a tool strip button usable as a data-binding target through IBindableComponent; the
 * binding context and the bindings collection are each created on first read.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace Midarel.SFC.UI.Forms.Control
{
    internal class BindableToolStripButton : ToolStripButton, IBindableComponent
    {
        private BindingContext bindingContext;
        private ControlBindingsCollection dataBindings;
        /// <summary>
        /// バインドコンテキストを取得、設定します。
        /// </summary>
        [Browsable(false)]
        public BindingContext BindingContext
        {
            get
            {
                // Created on first read, so a button that is never bound allocates none; a context
                // assigned through the setter replaces it.
                if (this.bindingContext == null)
                {
                    this.bindingContext = new BindingContext();
                }
                return this.bindingContext;
            }
            set
            {
                this.bindingContext = value;
            }
        }

        /// <summary>
        /// コントロールバインドを取得、設定します。
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ControlBindingsCollection DataBindings
        {
            get
            {
                if (this.dataBindings == null)
                {
                    // The collection is owned by this button and kept for its lifetime, so
                    // bindings added once stay in effect.
                    this.dataBindings = new ControlBindingsCollection(this);
                }
                return this.dataBindings;
            }
        }

    }
}
