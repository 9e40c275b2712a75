using System;
using Infragistics.Win.UltraWinGrid;
namespace Midarel.SFC.Extensions {
	/// <summary>
	/// Enabling, edit state and typed values of grid cells. A disabled cell cannot be activated
	/// and shows its text in the appearance's ForeColorDisabled.
	/// </summary>
	public static class UltraGridCellExtensions {
		public static void SetEnabled(this UltraGridCell self, bool enabled) {
			self.Activation = enabled ? Activation.AllowEdit : Activation.Disabled;
		}
		/// <summary>
		/// True when the cell can be edited: its column, row and own activation all allow it.
		/// </summary>
		public static bool IsAllowEdit(this UltraGridCell self) {
			return self.ActivationResolved == Activation.AllowEdit;
		}
		public static bool IsDisabled(this UltraGridCell self) {
			return self.ActivationResolved == Activation.Disabled;
		}
		/// <summary>
		/// The cell's value as T; null, DBNull or a value that does not convert gives defaultValue.
		/// Enums convert from their names and numbers, strings from any value's text.
		/// </summary>
		public static T GetValue<T>(this UltraGridCell self, T defaultValue = default(T)) {
			return ConvertValue(self?.Value, defaultValue);
		}
		internal static T ConvertValue<T>(object value, T defaultValue) {
			if (value is T typed) {
				return typed;
			}
			if (value == null || value is DBNull) {
				return defaultValue;
			}
			var type = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
			try {
				if (type == typeof(string)) {
					return (T)(object)Convert.ToString(value);
				}
				if (type.IsEnum) {
					if (value is string text) {
						return (T)Enum.Parse(type, text, true);
					}
					return (T)Enum.ToObject(type, value);
				}
				if (value is IConvertible) {
					return (T)Convert.ChangeType(value, type);
				}
			}
			catch (FormatException) {
			}
			catch (InvalidCastException) {
			}
			catch (OverflowException) {
			}
			catch (ArgumentException) {
			}
			return defaultValue;
		}
	}
	public static class UltraGridColumnExtensions {
		public static void SetEnabled(this UltraGridColumn self, bool enabled) {
			self.CellActivation = enabled ? Activation.AllowEdit : Activation.Disabled;
		}
		public static bool IsAllowEdit(this UltraGridColumn self) {
			return self.CellActivation == Activation.AllowEdit;
		}
		public static bool IsDisabled(this UltraGridColumn self) {
			return self.CellActivation == Activation.Disabled;
		}
		/// <summary>
		/// Sets the largest integer the column takes; the value is kept boxed as int.
		/// </summary>
		public static void SetMaxValueInt(this UltraGridColumn self, int maxValue) {
			self.MaxValue = maxValue;
		}
		/// <summary>
		/// Sets the smallest and the largest number the column takes; both are kept boxed as double.
		/// </summary>
		public static void SetInputRange(this UltraGridColumn self, double minValue, double maxValue) {
			self.MinValue = minValue;
			self.MaxValue = maxValue;
		}
	}
	public static class UltraGridRowExtensions {
		public static void SetEnabled(this UltraGridRow self, bool enabled) {
			self.Activation = enabled ? Activation.AllowEdit : Activation.Disabled;
		}
		public static bool IsAllowEdit(this UltraGridRow self) {
			return self.Activation == Activation.AllowEdit;
		}
		public static bool IsDisabled(this UltraGridRow self) {
			return self.Activation == Activation.Disabled;
		}
		/// <summary>
		/// The value of the row's cell in the column key, as T (see <see cref="UltraGridCellExtensions.GetValue{T}"/>).
		/// </summary>
		public static T GetValue<T>(this UltraGridRow self, string key, T defaultValue = default(T)) {
			return self.Cells[key].GetValue(defaultValue);
		}
	}
}
