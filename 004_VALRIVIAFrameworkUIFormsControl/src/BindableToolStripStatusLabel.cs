/*
 * Item derived from ToolStripMenuItem, so it behaves as a menu item, that implements
 * IBindableComponent so its properties can take data bindings. The binding context and the
 * bindings collection are created lazily on first read. The context is a new, separate
 * BindingContext unless the caller assigns one, such as the form's, to share currency managers.
 */
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.ComponentModel;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    [ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip |
    ToolStripItemDesignerAvailability.MenuStrip |
    ToolStripItemDesignerAvailability.ContextMenuStrip)]
    public class BindableToolStripStatusLabel : ToolStripMenuItem, IBindableComponent
    {
        private BindingContext _bindingContext;
        private ControlBindingsCollection _dataBindings;

        /// <summary>
        /// Setting null makes the next read create a fresh, empty context.
        /// </summary>
        [Browsable(false)]
        public BindingContext BindingContext
        {
            get
            {
                if (this._bindingContext == null)
                {
                    this._bindingContext = new BindingContext();
                }
                return this._bindingContext;
            }
            set
            {
                this._bindingContext = value;
            }
        }

        /// <summary>
        /// Content serialization makes the designer write out each binding in the collection rather
        /// than the collection reference.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ControlBindingsCollection DataBindings
        {
            get
            {
                if (this._dataBindings == null)
                {
                    this._dataBindings = new ControlBindingsCollection(this);
                }
                return this._dataBindings;
            }
        }
    }
}
