/*
 * Checks how TaskViewContainerBase ties its tabs to task views. A minimal view counts its
 * BecomeActive calls and answers BecomeInactive with a flag. A container subclass builds its tabs
 * from the views and exposes its single tab control.
 */
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace Jalvanor.NBM_TS.Tests
{
	public class TaskViewContainerBaseTests
	{
		private class View : TaskViewBase
		{
			public int Activations;
			public bool AllowLeave = true;
			public override void BecomeActive() { Activations++; }
			/// <summary>
			/// Returning false refuses to leave the view, which the test uses to keep a tab change
			/// from taking effect.
			/// </summary>
			public override bool BecomeInactive() { return AllowLeave; }
		}

		private class Container : TaskViewContainerBase
		{
			public Container(TaskViewBase[] Views) { CreateTabsAndShowTabControl(Views); }
			public DevComponents.DotNetBar.TabControl Tabs { get { return Controls.OfType<DevComponents.DotNetBar.TabControl>().Single(); } }
		}

		[Fact]
		public void TabsActivateTheirViewsAndAViewCanRefuseToBeLeft()
		{
			View first = new View(), second = new View();
			Container container = new Container(new TaskViewBase[] { first, second });
			Assert.Equal(2, container.Tabs.Tabs.Count);
			Assert.Same(first, container.SelectedTaskView);

			container.BecomeActive();
			Assert.Equal(1, first.Activations);

			container.Tabs.SelectedTabIndex = 1;
			Assert.Same(second, container.SelectedTaskView);
			Assert.Equal(1, second.Activations);

			second.AllowLeave = false;
			container.Tabs.SelectedTabIndex = 0;
			// The refused switch leaves the second view selected, and the container's own
			// BecomeInactive then reports false as well.
			Assert.Same(second, container.SelectedTaskView);
			Assert.False(container.BecomeInactive());
		}
	}
}
