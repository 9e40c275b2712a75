/*
 * Checks that validators placed on a BasicForm join its Validators list once the form is shown,
 * leave it when removed, and rejoin when added back. Validate sets each validator's IsValid, and
 * the form's IsValid, from the current input. A validator finds its target by the Name given in
 * ControlToValidate, so the names must match. One test points a RangeValidator at a
 * BasicNumericUpDown.
 */
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class ValidatorTests
	{
		[Fact]
		public void FormValidationRejectsAndAcceptsTheInput()
		{
			using (var form = new BasicForm { ShowInTaskbar = false })
			{
				var name = new BasicTextBox { Name = "NameTextBox" };
				var port = new BasicTextBox { Name = "PortTextBox" };
				// The target is named by its Name string, not passed as a reference.
				var required = new RequiredFieldValidator { ControlToValidate = "NameTextBox" };
				var range = new RangeValidator
				{
					ControlToValidate = "PortTextBox",
					Type = ValidationDataType.Integer,
					MinimumValue = "1",
					MaximumValue = "65535"
				};
				form.Controls.AddRange(new Control[] { name, port, required, range });
				// The validators join the form's list when their handles are created.
				form.Show();
				Assert.Equal(2, form.Validators.Count);

				// A name of only whitespace fails the required check, and 70000 is above the 65535
				// maximum.
				name.Text = "  ";
				port.Text = "70000";
				form.Validate();
				// Both validators fail here, and the form reports itself invalid.
				Assert.False(form.IsValid);
				Assert.False(required.IsValid);
				Assert.False(range.IsValid);

				name.Text = "pop";
				port.Text = "110";
				form.Validate();
				// The same form turns valid again, so IsValid is worked out anew on each Validate.
				Assert.True(form.IsValid);
			}
		}

		[Fact]
		public void AValidatorChecksANumericUpDown()
		{
			using (var form = new BasicForm { ShowInTaskbar = false })
			{
				// A value of 20 is above the maximum of 10.
				var count = new BasicNumericUpDown { Name = "CountUpDown", Value = 20 };
				var range = new RangeValidator
				{
					ControlToValidate = "CountUpDown",
					Type = ValidationDataType.Integer,
					MinimumValue = "1",
					MaximumValue = "10"
				};
				form.Controls.AddRange(new Control[] { count, range });
				form.Show();

				form.Validate();
				Assert.False(range.IsValid);

				// 5 lies within 1 to 10.
				count.Value = 5;
				form.Validate();
				Assert.True(range.IsValid);
			}
		}

		[Fact]
		public void ARemovedValidatorLeavesTheFormsList()
		{
			using (var form = new BasicForm { ShowInTaskbar = false })
			{
				var name = new BasicTextBox { Name = "NameTextBox" };
				var required = new RequiredFieldValidator { ControlToValidate = "NameTextBox" };
				form.Controls.AddRange(new Control[] { name, required });
				form.Show();

				// Removing the validator takes it off the list at once, without showing the form
				// again.
				form.Controls.Remove(required);
				Assert.Equal(0, form.Validators.Count);
				form.Validate();
				// The empty name is no longer checked, so the form is valid.
				Assert.True(form.IsValid);

				form.Controls.Add(required);
				Assert.Equal(1, form.Validators.Count);
			}
		}
	}
}
