/*
 * Makes a tool strip menu item a data-binding target in the same lazy way as the bindable button.
 * It can also link a bindable button to itself, binding the button and forwarding the button's
 * clicks to the item. Clone makes a plain copy of a few display properties.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.UI.Forms.Control
{
    internal class BindableToolStripMenuItem : ToolStripMenuItem, IBindableComponent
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
                    this.dataBindings = new ControlBindingsCollection(this);
                }
                return this.dataBindings;
            }
        }

        /// <summary>
        /// ボタンとの連携を行います。
        /// </summary>
        /// <param name="button">ボタン</param>
        public void LinkageTool(BindableToolStripButton button)
        {
            // Uses an Add overload from the extensions namespace, with this item as data source
            // and OnValidation as update mode, to bind the button's Enabled property.
            button.DataBindings.Add("Enabled", this, DataSourceUpdateMode.OnValidation);
            // Each call adds another handler, so linking the same button twice makes one button
            // click perform the item's click twice.
            button.Click += (s, e) => { PerformClick(); };
        }

        /// <summary>
        /// The copy carries only text, name, image, tag and enabled state; bindings, binding
        /// context, click handlers and drop-down items stay with the original.
        /// </summary>
        public BindableToolStripMenuItem Clone()
        {
            return new BindableToolStripMenuItem()
            {
                Text = this.Text,
                Name = this.Name,
                Image = this.Image,
                Tag = this.Tag,
                Enabled = this.Enabled
            };
        }
    }
}
