/*
 * Static helpers for WPF views: invoking buttons as a user click would, clearing focus, raising a
 * synthetic mouse-down, collecting item containers, and walking the visual tree up or down to find
 * elements by type and, optionally, by name. Three core walks carry the search work:
 * VisualParentSearch, VisualChildrenSearch (with its indexed twin) and VisualDownwardSearch. Each
 * takes an exactClass flag, and with it false, type matching goes through IsSameOrSubclass. The
 * shorter overloads only fill in defaults (exact type, no name) and cast the result to T.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Automation.Peers;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace BrabeTia.Desktop.Behaviors
{
	public static class BehaviorHelper
	{
		/// <summary>
		/// Invokes through the UI Automation Invoke pattern, so the button's Click handlers and
		/// Command run as they would for a real click; a disabled button is left alone.
		/// </summary>
		public static void ActivateButton(Button btn)
		{
			if (btn == null)
				return;

			var peer = new ButtonAutomationPeer(btn);
			var invokeProv = peer.GetPattern(PatternInterface.Invoke) as System.Windows.Automation.Provider.IInvokeProvider;
			if (btn.IsEnabled)
				invokeProv.Invoke();
		}

		public static void ActivateButton(FrameworkElement owner, string name)
		{
			if (owner == null)
				return;

			// FindName looks in the owner's name scope; a missing name or an element that is not a
			// Button does nothing.
			var btn = owner.FindName(name) as Button;
			if (btn != null)
				ActivateButton(btn);
		}

		/// <summary>
		/// Returns true if the type represents a subclass
		/// </summary>
		public static bool IsSameOrSubclass(Type potentialBase, Type potentialDescendant)
		{
			// IsSubclassOf is false for the type itself, hence the equality test, and interfaces
			// are not considered. Example: (Control, Button) gives true, (Button, Control) gives
			// false.
			return potentialDescendant.IsSubclassOf(potentialBase)
				|| potentialDescendant == potentialBase;
		}

		public static void ClearFocusFrom(this DependencyObject elem)
		{
			// Logical focus within the focus scope and keyboard focus are separate, so clearing
			// only one would leave the other on the old element.
			FocusManager.SetFocusedElement(FocusManager.GetFocusScope(elem), null);
			Keyboard.ClearFocus();
		}

		public static void ClickElement(this UIElement elem, object originalSource, MouseButton button = MouseButton.Left)
		{
			// Only a MouseDown event is raised, with timestamp 0 and Source set to the given
			// object; no MouseUp follows and no real mouse state changes.
			var eventArgs = new MouseButtonEventArgs(Mouse.PrimaryDevice, 0, button)
			{
				RoutedEvent = UIElement.MouseDownEvent,
				Source = originalSource,
			};

			elem.RaiseEvent(eventArgs);
		}

		public static IList<T> GetAllViewItems<T>(this ItemsControl listControl) where T : DependencyObject
		{
			// One slot per item; ContainerFromIndex gives null for items whose containers have not
			// been generated, as under virtualization.
			int containerCount = listControl.Items.Count;
			var ret = new List<T>();

			for (int i = 0; i < containerCount; i++)
			{
				ret.Add(listControl.ItemContainerGenerator.ContainerFromIndex(i) as T);
			}

			// Only the first slot gets a fallback, from the first ListViewItem or subclass found
			// below the control.
			if(ret.Count >= 1 && ret[0] == null)
            {
				var element = VisualDownwardSearch<ListViewItem>(listControl, false) as T;
				ret[0] = element;
			}

			return ret;
		}

		public static FrameworkElement VisualParentSearch<T>(this DependencyObject source, bool exactClass, string name) where T : FrameworkElement
		{
			FrameworkElement frameworkElement;
			// Walks up from source, testing source itself first. The loop stops at an element that
			// is not a FrameworkElement or has no visual parent, and returns it untested, so the
			// typed overloads' cast gives null unless that element is a T.
			while (((frameworkElement = source as FrameworkElement) != null) && (VisualTreeHelper.GetParent(source) != null))
			{
				// A null name matches any element; otherwise Name must match exactly, case
				// included.
				bool found = name == null || (name != null && frameworkElement.Name.Equals(name, StringComparison.Ordinal));

				if (exactClass)
				{
					if (source.GetType() == typeof(T) && found)
						return source as FrameworkElement;
				}
				else if (IsSameOrSubclass(typeof(T), source.GetType()) && found)
					return source as FrameworkElement;

				source = VisualTreeHelper.GetParent(source);
			}
			return source as FrameworkElement;
		}

		public static T VisualParentSearch<T>(this DependencyObject source) where T : FrameworkElement
		{
			return VisualParentSearch<T>(source, true, null) as T;
		}

		public static T VisualParentSearch<T>(this DependencyObject source, bool exactClass) where T : FrameworkElement
		{
			return VisualParentSearch<T>(source, exactClass, null) as T;
		}

		public static T VisualParentSearch<T>(this DependencyObject source, string name) where T : FrameworkElement
		{
			return VisualParentSearch<T>(source, true, name) as T;
		}

		/// <summary>
		/// Depth-first: a child not exactly of type T is searched before it is tested, so matches
		/// inside it come before the child itself. A child exactly of type T is not searched
		/// further. With exactClass false, a subclass of T is both searched and added.
		/// </summary>
		public static List<T> VisualChildrenSearch<T>(this DependencyObject source, bool exactClass) where T : FrameworkElement
		{
			var ret = new List<T>();
			if (source != null)
			{
				int count = (source != null) ? VisualTreeHelper.GetChildrenCount(source) : 0;
				for (int i = 0; i < count; i++)
				{
					var o = VisualTreeHelper.GetChild(source, i);

					if (o.GetType() != typeof(T))
						ret.AddRange(VisualChildrenSearch<T>(o, exactClass));

					if (exactClass)
					{
						if (o.GetType() == typeof(T))
							ret.Add(o as T);
					}
					else if (IsSameOrSubclass(typeof(T), o.GetType()))
						ret.Add(o as T);
				}
			}
			return ret;
		}

		public class IndexedFrameworkElement
        {
			public int Index { get; }
			public FrameworkElement Element { get; }

			public IndexedFrameworkElement( int index, FrameworkElement element)
            {
				Index = index;
				Element = element;
			}
		}

		/// <summary>
		/// Same walk as VisualChildrenSearch; Index is the element's position among its own
		/// parent's visual children, not its place in the returned list.
		/// </summary>
		public static List<IndexedFrameworkElement> VisualChildrenSearchIndexed<T>(this DependencyObject source, bool exactClass) where T : FrameworkElement
		{
			var ret = new List<IndexedFrameworkElement>();
			if (source != null)
			{
				int count = (source != null) ? VisualTreeHelper.GetChildrenCount(source) : 0;
				for (int i = 0; i < count; i++)
				{
					var o = VisualTreeHelper.GetChild(source, i);

					if (o.GetType() != typeof(T))
						ret.AddRange(VisualChildrenSearchIndexed<T>(o, exactClass));

					if (exactClass)
					{
						if (o.GetType() == typeof(T))
							ret.Add(new IndexedFrameworkElement(i, o as T));
					}
					else if (IsSameOrSubclass(typeof(T), o.GetType()))
						ret.Add(new IndexedFrameworkElement(i, o as T));
				}
			}
			return ret;
		}

		public static List<T> VisualChildrenSearch<T>(this DependencyObject source) where T : FrameworkElement
		{
			return VisualChildrenSearch<T>(source, true);
		}

		public static List<IndexedFrameworkElement> VisualChildrenSearchIndexed<T>(this DependencyObject source) where T : FrameworkElement
        {
			return VisualChildrenSearchIndexed<T>(source, true);
		}

		/// <summary>
		/// Returns the first match in depth-first order, or source itself when nothing matches.
		/// Each FrameworkElement child is tested by name, then searched, and the search result (a
		/// match, or the child when nothing below matched) is tested again. Children that are not
		/// FrameworkElements are skipped along with their subtrees. Example: finding a Button under
		/// a Grid holding a TextBlock and then a StackPanel with a Button. The TextBlock's empty
		/// search returns it and it fails; the StackPanel's search returns the Button.
		/// </summary>
		public static FrameworkElement VisualDownwardSearch<T>(this DependencyObject source, bool exactClass, string name) where T : FrameworkElement
		{
			if (source != null)
			{
				int count = (source != null) ? VisualTreeHelper.GetChildrenCount(source) : 0;
				for (int i = 0; i < count; i++)
				{
					var frameworkElement = VisualTreeHelper.GetChild(source, i) as FrameworkElement;
					if (frameworkElement != null)
					{
						if (name != null && frameworkElement.Name.Equals(name, StringComparison.Ordinal))
							return frameworkElement;

						if (exactClass)
						{
							if (name != null || frameworkElement.GetType() != typeof(T))
								frameworkElement = VisualDownwardSearch<T>(frameworkElement, exactClass, name);

							if (name != null ? frameworkElement.Name.Equals(name, StringComparison.Ordinal) : frameworkElement.GetType() == typeof(T))
								return frameworkElement;
						}
						else
						{
							if (name != null || !IsSameOrSubclass(typeof(T), frameworkElement.GetType()))
								frameworkElement = VisualDownwardSearch<T>(frameworkElement, exactClass, name);

							if (name != null ? frameworkElement.Name.Equals(name, StringComparison.Ordinal) : IsSameOrSubclass(typeof(T), frameworkElement.GetType()))
								return frameworkElement;
						}
					}
				}
			}
			return source as FrameworkElement;
		}

		public static T VisualDownwardSearch<T>(this DependencyObject source) where T : FrameworkElement
		{
			return VisualDownwardSearch<T>(source, true, null) as T;
		}

		public static T VisualDownwardSearch<T>(this DependencyObject source, bool exactClass) where T : FrameworkElement
		{
			return VisualDownwardSearch<T>(source, exactClass, null) as T;
		}

		public static T VisualDownwardSearch<T>(this DependencyObject source, string name) where T : FrameworkElement
		{
			return VisualDownwardSearch<T>(source, true, name) as T;
		}
	}
}
