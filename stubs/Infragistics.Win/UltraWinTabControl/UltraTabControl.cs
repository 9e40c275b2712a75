// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinTabControl), written from the callers in part 006.
namespace Infragistics.Win.UltraWinTabControl
{
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;
	using System.Windows.Forms;

	/// <summary>
	/// A tab control whose tabs can be hidden and shown again. Its page controls stay among its
	/// <see cref="Control.Controls"/> whether their tab shows or not; a TabControl strip on top shows the
	/// visible tabs, and the selected tab's page fills the rest.
	/// </summary>
	public class UltraTabControl : Control
	{
		private readonly TabControl strip = new TabControl { Dock = DockStyle.Top };

		private UltraTab selectedTab;

		private bool updating;

		public UltraTabControl()
		{
			this.Tabs = new UltraTabsCollection();
			this.strip.Height = this.strip.ItemSize.Height + 4;
			this.strip.SelectedIndexChanged += (s, e) =>
			{
				if (this.updating) return;
				var visible = this.Tabs.Where(t => t.Visible).ToList();
				if (this.strip.SelectedIndex >= 0 && this.strip.SelectedIndex < visible.Count) this.SelectedTab = visible[this.strip.SelectedIndex];
			};
			this.Controls.Add(this.strip);
		}

		public UltraTabsCollection Tabs { get; }

		/// <summary>
		/// The selected tab; only a visible tab can be selected.
		/// </summary>
		public UltraTab SelectedTab
		{
			get { return this.selectedTab; }
			set
			{
				if (value != null && (!value.Visible || value.Control != this)) return;
				this.selectedTab = value;
				this.Refresh(false);
			}
		}

		/// <summary>
		/// Shows the visible tabs in the strip and the selected tab's page.
		/// </summary>
		internal void Refresh(bool tabsChanged)
		{
			if (this.selectedTab != null && !this.selectedTab.Visible) this.selectedTab = null;
			if (this.selectedTab == null) this.selectedTab = this.Tabs.FirstOrDefault(t => t.Visible);
			var visible = this.Tabs.Where(t => t.Visible).ToList();
			this.updating = true;
			try
			{
				if (tabsChanged || this.strip.TabPages.Count != visible.Count)
				{
					this.strip.TabPages.Clear();
					this.strip.TabPages.AddRange(visible.Select(t => new TabPage(t.Text ?? string.Empty)).ToArray());
				}
				else
				{
					for (var i = 0; i < visible.Count; i++)
					{
						this.strip.TabPages[i].Text = visible[i].Text ?? string.Empty;
					}
				}

				var index = visible.IndexOf(this.selectedTab);
				if (index >= 0 && this.strip.SelectedIndex != index) this.strip.SelectedIndex = index;
			}
			finally
			{
				this.updating = false;
			}

			foreach (var tab in this.Tabs.Where(t => t.TabPage != null))
			{
				tab.TabPage.Visible = tab == this.selectedTab;
				if (tab == this.selectedTab) tab.TabPage.BringToFront();
			}
		}
	}

	/// <summary>
	/// The tabs of an <see cref="UltraTabControl"/>.
	/// </summary>
	public class UltraTabsCollection : IEnumerable<UltraTab>
	{
		private readonly List<UltraTab> tabs = new List<UltraTab>();

		public IEnumerator<UltraTab> GetEnumerator()
		{
			return this.tabs.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// A tab: its text, whether it shows, and its page.
	/// </summary>
	public class UltraTab
	{
		private string text;

		private bool visible = true;

		private UltraTabPageControl tabPage;

		internal UltraTabControl Control { get; set; }

		public string Text
		{
			get { return this.text; }
			set { this.text = value; this.Control?.Refresh(false); }
		}

		/// <summary>
		/// Whether the tab shows; hiding the selected tab selects the first visible one.
		/// </summary>
		public bool Visible
		{
			get { return this.visible; }
			set
			{
				if (this.visible == value) return;
				this.visible = value;
				this.Control?.Refresh(true);
			}
		}

		/// <summary>
		/// Whether the tab is the selected one.
		/// </summary>
		public bool Selected
		{
			get { return this.Control != null && this.Control.SelectedTab == this; }
			set
			{
				if (value && this.Control != null) this.Control.SelectedTab = this;
			}
		}

		/// <summary>
		/// The page the tab shows.
		/// </summary>
		public UltraTabPageControl TabPage
		{
			get { return this.tabPage; }
			set
			{
				if (this.tabPage != null) this.tabPage.Tab = null;
				this.tabPage = value;
				if (value != null) value.Tab = this;
			}
		}
	}

	/// <summary>
	/// The page of a tab: a panel for the controls the tab shows.
	/// </summary>
	public class UltraTabPageControl : Panel
	{
		/// <summary>
		/// The tab that shows the page.
		/// </summary>
		public UltraTab Tab { get; internal set; }
	}
}
