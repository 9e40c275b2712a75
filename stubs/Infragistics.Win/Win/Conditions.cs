// Stand-in for the Infragistics grid (Infragistics.Win), written from the callers in part 006.
namespace Infragistics.Win
{
	using System;
	using System.Globalization;

	/// <summary>
	/// A test on a cell value, used by <see cref="ConditionValueAppearance"/>.
	/// </summary>
	public interface ICondition
	{
		/// <summary>
		/// Whether <paramref name="value"/> meets the condition.
		/// </summary>
		bool Matches(object value);
	}

	/// <summary>
	/// Compares a value with a fixed operand, both taken as <see cref="CompareType"/>.
	/// </summary>
	public class OperatorCondition : ICondition
	{
		public OperatorCondition(ConditionOperator conditionOperator, object compareValue, bool caseSensitive, Type compareType)
		{
			this.Operator = conditionOperator;
			this.CompareValue = compareValue;
			this.CaseSensitive = caseSensitive;
			this.CompareType = compareType ?? typeof(string);
		}

		public ConditionOperator Operator { get; }

		public object CompareValue { get; }

		public bool CaseSensitive { get; }

		public Type CompareType { get; }

		public bool Matches(object value)
		{
			if (value == null || value is DBNull) return false;
			int result;
			if (this.CompareType == typeof(string))
			{
				result = string.Compare(Convert.ToString(value, CultureInfo.CurrentCulture), Convert.ToString(this.CompareValue, CultureInfo.CurrentCulture),
					this.CaseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase);
			}
			else
			{
				try
				{
					var left = (IComparable)Convert.ChangeType(value, this.CompareType, CultureInfo.CurrentCulture);
					result = left.CompareTo(Convert.ChangeType(this.CompareValue, this.CompareType, CultureInfo.CurrentCulture));
				}
				catch (Exception ex) when (ex is InvalidCastException || ex is FormatException || ex is OverflowException)
				{
					return false;
				}
			}

			switch (this.Operator)
			{
				case ConditionOperator.Equals: return result == 0;
				case ConditionOperator.NotEquals: return result != 0;
				case ConditionOperator.LessThan: return result < 0;
				case ConditionOperator.LessThanOrEqualTo: return result <= 0;
				case ConditionOperator.GreaterThan: return result > 0;
				default: return result >= 0;
			}
		}
	}

	/// <summary>
	/// Appearances chosen by the value of a cell: the first condition that matches gives its appearance.
	/// </summary>
	public class ConditionValueAppearance
	{
		private readonly ICondition[] conditions;

		private readonly Appearance[] appearances;

		public ConditionValueAppearance(ICondition[] conditions, Appearance[] appearances)
		{
			this.conditions = conditions ?? new ICondition[0];
			this.appearances = appearances ?? new Appearance[0];
		}

		/// <summary>
		/// The appearance for <paramref name="value"/>, or null when no condition matches.
		/// </summary>
		public Appearance GetAppearance(object value)
		{
			for (var i = 0; i < this.conditions.Length && i < this.appearances.Length; i++)
			{
				if (this.conditions[i] != null && this.conditions[i].Matches(value)) return this.appearances[i];
			}

			return null;
		}
	}
}
