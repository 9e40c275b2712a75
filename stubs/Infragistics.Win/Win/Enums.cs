// Stand-in for the Infragistics grid (Infragistics.Win, Infragistics.Win.Layout), written from the callers in part 006.
namespace Infragistics.Win
{
	/// <summary>
	/// A three-state flag: Default leaves the decision to the next level up (band, layout).
	/// </summary>
	public enum DefaultableBoolean
	{
		Default,
		True,
		False,
	}

	/// <summary>
	/// Text renderer of a control; stored only.
	/// </summary>
	public enum TextRenderingMode
	{
		Default,
		GDI,
		GDIPlus,
	}

	/// <summary>
	/// Header look; stored only.
	/// </summary>
	public enum HeaderStyle
	{
		Default,
		Standard,
		XPThemed,
	}

	/// <summary>
	/// When buttons (spin buttons) of an editor show; stored only.
	/// </summary>
	public enum ButtonDisplayStyle
	{
		Always,
		OnMouseEnter,
		OnFocus,
	}

	/// <summary>
	/// Look of an editor; stored only.
	/// </summary>
	public enum EmbeddableElementDisplayStyle
	{
		Default,
		VisualStudio2005,
	}

	/// <summary>
	/// Horizontal text alignment.
	/// </summary>
	public enum HAlign
	{
		Default,
		Left,
		Center,
		Right,
	}

	/// <summary>
	/// Comparison of an <see cref="OperatorCondition"/>.
	/// </summary>
	public enum ConditionOperator
	{
		Equals,
		NotEquals,
		LessThan,
		LessThanOrEqualTo,
		GreaterThan,
	}
}

namespace Infragistics.Win.Layout
{
	/// <summary>
	/// Whether the user may change the span of a row-layout label or cell; stored only.
	/// </summary>
	public enum GridBagLayoutAllowSpanSizing
	{
		Default,
		None,
		Horizontal,
		Width,
		AllowAll,
	}
}
