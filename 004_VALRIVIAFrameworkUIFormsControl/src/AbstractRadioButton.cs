/*
 * Abstract serializable radio button carrying IControl, with Checked named by ValidationProperty;
 * it adds no members.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	[Serializable]
	[ToolboxBitmap(typeof(RadioButton))]
	[ValidationProperty("Checked")]
	public abstract class AbstractRadioButton : RadioButton, IControl
	{
	}
}
