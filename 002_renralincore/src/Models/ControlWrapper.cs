/*
 * Provides the models the core layer hands to the console host: button descriptors, wrappers that
 * expose a Form or Control for hosting, static events raised from plugin messages, a name-based
 * plugin provider, a reference-counted overlay waiter, and helpers for key/text pairs, form
 * placement, SQL connection data and form tags. The host messages "abx.Initialize" and
 * "abx.FrameworkClosing" reach abxEventCatcherPlugin.goMessage, which raises the matching
 * abxEventProvider event with the global main form as sender. renralinProvider resolves plugin
 * names through clsPluginServices and forwards commands, views and messages. SerializableFormInfo
 * needs Form set, OnStartSerializing called before its properties are saved, and
 * OnEndDeserializing called after they are loaded.
 */
using renralin.console.shared;
using renralin.core.Contracts;
using renralin.core.Properties;
using renralin.framework;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml;

namespace renralin.core.Models {
	/// <summary>
	/// Stores each overridden abxButton member in a plain auto-property, with no logic of its own.
	/// </summary>
	public class abxSimpleButton : abxButton {

		public override Guid Id { get; set; }

		public override int Index { get; set; }

		public override string Title { get; set; }

		public override bool ForButtonBar { get; set; }

		public override bool ForMenu { get; set; }
    }
    /// <summary>
    /// Has the same stored members as abxSimpleButton, plus a ChildButtons list created once per
    /// instance. The list reference cannot be replaced, but items can be added to it or removed
    /// from it.
    /// </summary>
    public class abxDropDownButton : abxButton {
        public override Guid Id { get; set; }

        public override int Index { get; set; }

        public override string Title { get; set; }

        public override bool ForButtonBar { get; set; }

        public override bool ForMenu { get; set; }

        public override List<IAbxControlButton> ChildButtons { get; } = new List<IAbxControlButton>();
    }
    /// <summary>
    /// Hosts a Form inside another container. Every read of Control turns the form into a
    /// borderless, visible, non-top-level child, so callers get an embeddable control without
    /// further setup.
    /// </summary>
    public abstract class abxControlFormWrapper<T> : abxControlWrapper where T : Form, IAbxControl, new() {
		private T _form;
		/// <summary>
		/// Creates the form eagerly, not on first access; this needs the new() constraint on T.
		/// </summary>
		public abxControlFormWrapper() {
            _form = new T();
        }
		/// <summary>
		/// If the form passed in is null, Control returns null without touching any settings.
		/// </summary>
		public abxControlFormWrapper(T form) => _form = form;
		public override Control Control {
			get {
				if (_form != null) {
					// TopLevel has to be false before the form can be added to another control's
					// Controls collection, because WinForms rejects a top-level form as a child.
					_form.TopLevel = false;
					_form.FormBorderStyle = FormBorderStyle.None;
					_form.Visible = true;
				}
				return _form;
			}
		}
	}
	/// <summary>
	/// Describes something the host can show: its identity, title and control, plus flags for the
	/// title, menu and button bar. HideTitle defaults to true; IsChild, HideMenu and HideButtonBar
	/// default to false. Subclasses override the getters to change these.
	/// </summary>
	public abstract class abxControlWrapper {
        public virtual bool HideTitle { get; } = true;

        public virtual bool IsChild { get; } = false;

        public virtual bool HideMenu { get; }

		public virtual bool HideButtonBar { get; }

		/// <summary>
		/// Starts as a new empty list for each instance, so adding to it does not meet null unless
		/// a caller assigns null.
		/// </summary>
		public virtual List<IAbxControlButton> Buttons { get; set; } = new List<IAbxControlButton>();

		public abstract Guid Id { get; }
		public abstract string Title { get; }

		public abstract Control Control { get; }
	}
	/// <summary>
	/// Control-based counterpart of abxControlFormWrapper. It returns the stored control unchanged
	/// and exposes _control to subclasses.
	/// </summary>
	public abstract class abxControlWrapper<T> : abxControlWrapper where T : Control, IAbxControl, new() {
		protected T _control;

		public abxControlWrapper() {
            _control = new T();
		}
		public abxControlWrapper(T control) => _control = control;

		public override Control Control => _control;
	}
	/// <summary>
	/// Static event hub: abxEventCatcherPlugin calls the internal Raise methods when the host sends
	/// the matching message. Because the handler fields are static, a subscription lasts for the
	/// process until it is removed explicitly.
	/// </summary>
	public class abxEventProvider {
		private static EventHandler _initialize;
		private static EventHandler _frameworkclosing;

		public static event EventHandler Initialize {
			add => _initialize += value;
			remove => _initialize -= value;
		}

		public static event EventHandler FrameworkClosing {
			add => _frameworkclosing += value;
			remove => _frameworkclosing -= value;
		}

		/// <summary>
		/// The sender is the global main form and the arguments are an empty EventArgs. Handlers
		/// run synchronously in subscription order, and an exception in one stops the handlers
		/// after it; with no subscribers nothing happens.
		/// </summary>
		internal static void RaiseInitialize() {
			if (_initialize != null)
				_initialize.Invoke(console.shared.mdlGlobalConsole.goApplicationMainForm, new EventArgs());
		}
		internal static void RaiseFrameworkClosing() {
			if (_frameworkclosing != null)
				_frameworkclosing.Invoke(console.shared.mdlGlobalConsole.goApplicationMainForm, new EventArgs());
		}
	}
	/// <summary>
	/// Plugin adapter with no menu items, forms or settings dialogs; it only turns host messages
	/// into abxEventProvider events.
	/// </summary>
	public class abxEventCatcherPlugin : console.plugins.@interface.clsPluginAdapter {
		public override string[] goGetMenuItems() => null;
		public override System.Windows.Forms.Form goGetForm(string Key) => null;
		public override bool gbHasSettingsDialog() => false;
		public override bool gbHasUserSettingsDialog() => false;
		/// <summary>
		/// Every message, whether matched or not, still goes to the base implementation, which
		/// supplies the return value and handled. Matching is exact and case-sensitive, so
		/// "abx.initialize" raises nothing.
		/// </summary>
		public override object goMessage(string sender, string message, object param, ref bool handled) {
			if (string.IsNullOrWhiteSpace(message))
				return base.goMessage(sender, message, param, ref handled);

			if (message == "abx.FrameworkClosing")
				abxEventProvider.RaiseFrameworkClosing();
			else if (message == "abx.Initialize")
				abxEventProvider.RaiseInitialize();

			return base.goMessage(sender, message, param, ref handled);
		}
    }
	/// <summary>
	/// Calls console plugins by name. Each public method resolves names through GetPlugin and does
	/// nothing, or returns default, when a plugin cannot be found.
	/// </summary>
	public class renralinProvider : IApplicationProvider, IReplaceableObject {
		public bool IsValidPlugin(string name) => GetPlugin(name) != null;
		/// <summary>
		/// Short names get the "renralin.plugins.console." prefix, so "x" and
		/// "renralin.plugins.console.x" resolve to the same plugin. Lookup failures yield null
		/// instead of throwing.
		/// </summary>
		private console.plugins.@interface.clsAvailablePlugin GetPlugin(string name) {
			if (string.IsNullOrWhiteSpace(name))
				return null;

			// The prefix test has no trailing dot, so a name that already starts with
			// "renralin.plugins.console" in any form is kept unchanged.
			if (!name.StartsWith("renralin.plugins.console"))
				name = "renralin.plugins.console." + name;

			try {
                return console.plugins.@interface.clsPluginServices.GetInstance().get_Item(name);
			}
			catch (Exception) {
				return null;
			}
		}

		public void ExecuteCommand(string name, string command) => ExecuteCommand<object>(name, command, null);
		/// <summary>
		/// Places the command in the command slot and string.Empty in the view slot; ExecuteView
		/// fills the two slots the other way round.
		/// </summary>
		public void ExecuteCommand<T>(string name, string command, T parameter) {
            console.plugins.@interface.clsAvailablePlugin p = GetPlugin(name);
			if (p != null)
				console.shared.mdlGlobalConsole.gDoCommand(p, command, string.Empty, parameter);
		}
		public void ExecuteView(string name, string view) => ExecuteView<object>(name, view, null);
		public void ExecuteView<T>(string name, string view, T parameter) {
            console.plugins.@interface.clsAvailablePlugin p = GetPlugin(name);
			if (p != null)
				console.shared.mdlGlobalConsole.gDoCommand(p, string.Empty, view, parameter);
		}

		/// <summary>
		/// Uses name as both the target and the sender, so the plugin sends the message to itself.
		/// </summary>
		public void PluginMessage(string name, string message) => PluginMessage<object, object>(name, name, message, null);
		public Q PluginMessage<T, Q>(string name, string message, T parameter) => PluginMessage<T, Q>(name, name, message, parameter);
		/// <summary>
		/// Both target and sender must resolve, otherwise nothing is sent and default(Q) comes
		/// back. The result is returned only if it already is a Q. For example, a null result, or a
		/// boxed int when Q is long, yields default(Q), because no conversion is tried.
		/// </summary>
		public Q PluginMessage<T, Q>(string name, string sender, string message, T parameter) {
            console.plugins.@interface.clsAvailablePlugin p = GetPlugin(name);
            console.plugins.@interface.clsAvailablePlugin s = GetPlugin(sender);
			if (p != null && s != null) {
				// handled starts false, and its value after the call is not used.
				bool handled = false;
				object obj = p.Message(s, p, message, parameter, ref handled);
				if (obj is Q q)
					return q;
				else return default(Q);
			}
			return default(Q);
		}
	}
	/// <summary>
	/// Reference-counted overlay waiter. Nested ShowWaiter calls share one DevExpress overlay shown
	/// over View. The overlay closes once HideWaiter has been called as often as ShowWaiter, or at
	/// once through HideAllWaiters.
	/// </summary>
	public abstract class WaitProviderBase : IWaitProvider {
		#region members

		private DevExpress.XtraSplashScreen.IOverlaySplashScreenHandle _handle;
		private int _counter = 0;

		#endregion

		#region properties

		protected virtual Form View { get; set; }
		#endregion


		#region methods

		/// <summary>
		/// Example: Show, Show, Hide, Hide. The first Show opens the overlay and moves the counter
		/// from 0 to 1. The second Show only raises it to 2, the first Hide lowers it to 1, and the
		/// second Hide closes the overlay and resets the counter to 0.
		/// </summary>
		public virtual void ShowWaiter() {
            // The overlay is bound to the View present at the opening call; changing View later
            // does not move an overlay that is already open.
            if (_counter <= 0 && _handle == null)
				_handle = DevExpress.XtraSplashScreen.SplashScreenManager.ShowOverlayForm(View);
            _counter++;
        }

		public virtual void HideWaiter() {
            // A count of 1 or less means this is the last outstanding call. Extra calls at 0 leave
            // the counter at 0 instead of letting it go negative.
            if (_counter <= 1) {
				if (_handle != null) {
					_handle.Close();
					_handle = null;
				}
                _counter = 0;
			}
            else _counter--;
        }

		/// <summary>
		/// Drops the nesting count and closes the overlay in one step, however many ShowWaiter
		/// calls are unmatched.
		/// </summary>
		public virtual void HideAllWaiters() {
			_counter = 0;
            if (_handle != null) {
                _handle.Close();
                _handle = null;
            }
        }

		#endregion
	}

    /// <summary>
    /// Waiter bound to the form given at construction.
    /// </summary>
    public class WaitProvider : WaitProviderBase
    {
        public WaitProvider(Form view) => View = view;
    }
    /// <summary>
    /// Waiter tied to the application's main form. The getter reads the global each time and the
    /// setter ignores assignments, so the overlay covers whatever main form exists when ShowWaiter
    /// opens it.
    /// </summary>
    internal class renralinWaitProvider : WaitProviderBase {
		protected override Form View {
			get => mdlGlobalConsole.goApplicationMainForm;
			set { }
		}
	}
	public class KeyTextPair<T> {
		public KeyTextPair() { }
		/// <summary>
		/// Text is taken from key.ToString() once, here. Later changes to the key object do not
		/// update it, and a null key throws.
		/// </summary>
		public KeyTextPair(T key) {
			Key = key;
			Text = key.ToString();
		}
		public KeyTextPair(T key, string text) {
			Key = key;
			Text = text;
		}
		public KeyTextPair(KeyValuePair<T, string> kvp) {
			Key = kvp.Key;
			Text = kvp.Value;
		}

		public T Key { get; set; }
		public string Text { get; set; }

		public override string ToString() {
			if (string.IsNullOrWhiteSpace(Text))
				return Key.ToString();
			else
				return Text;
		}
		/// <summary>
		/// Equality uses Key only, and a pair also equals a bare object of the key's exact runtime
		/// type. For example, new KeyTextPair&lt;int&gt;(5, "five") equals new
		/// KeyTextPair&lt;int&gt;(5) and also the boxed int 5. Two null keys are equal, and one
		/// null key never equals a non-null one. Keys of different runtime types, or an Equals call
		/// that throws, fall back to reference equality.
		/// </summary>
		public override bool Equals(object obj) {
			if (obj is KeyTextPair<T> kvp) {
				if (kvp.Key == null && Key == null)
					return true;
				if (kvp.Key == null || Key == null)
					return false;
				if (kvp.Key.GetType() == Key.GetType()) {
					try {
						return kvp.Key.Equals(Key);
					}
					catch (Exception) { }
				}
			}
			else if (obj != null && Key != null && obj.GetType() == Key.GetType()) {
				try {
					return obj.Equals(Key);
				}
				catch (Exception) { }
			}
			return base.Equals(obj);
		}
		/// <summary>
		/// Hashes the key alone, which matches Equals for comparisons between pairs.
		/// </summary>
		public override int GetHashCode() => Key.GetHashCode();
	}
	/// <summary>
	/// Holds a form's placement in a serializable shape: the bounds to restore, the window state
	/// and, when the form is maximized on several monitors, the screen's device name. Form itself
	/// is excluded from XML serialization.
	/// </summary>
	public class SerializableFormInfo {
		#region members
		#endregion


		#region properties

		[System.Xml.Serialization.XmlIgnore()]
		public Form Form { get; set; }


		public string MaximizedScreen { get; set; }

		public System.Drawing.Rectangle RestoreBounds { get; set; }
		public FormWindowState WindowState { get; set; }

		#endregion


		#region constructor
		public SerializableFormInfo() { }
		public SerializableFormInfo(Form form) {
			Form = form;
		}
		#endregion


		#region methods

		/// <summary>
		/// Moves a rectangle back onto the screen it falls on; only the position changes, never the
		/// size. Example with one monitor whose virtual screen and working area start at 0,0:
		/// bounds at X=-300 with width 800 overlap the screen by 500 pixels, fewer than 800. Left
		/// is below 0, so X becomes the working area's X, which is 0.
		/// </summary>
		private static System.Drawing.Rectangle CalcScreenBounds(System.Drawing.Rectangle formBounds) {
			System.Drawing.Rectangle workingArea = GetScreenWorkingArea(formBounds);
			System.Drawing.Rectangle virtualScreen = GetVirtualScreen(formBounds);
			System.Drawing.Rectangle intersection = System.Drawing.Rectangle.Intersect(virtualScreen, formBounds);
			if (NeedMoveFormHorizontally(intersection, virtualScreen, formBounds)) {
				if (formBounds.Left < virtualScreen.X) {
					formBounds.X = workingArea.X;
				}
				else if (formBounds.Right > virtualScreen.X) {
					formBounds.X = workingArea.Right - formBounds.Width;
				}
			}
			// Vertical example on a 1080-pixel-high screen: Y=900 with height 400 overlaps by 180
			// pixels. Top is above the screen's Y, so Y becomes working-area Bottom minus 400, for
			// example 640 when the working area ends at 1040.
			if (NeedMoveFormVertically(intersection, virtualScreen, formBounds)) {
				if (formBounds.Top < virtualScreen.Y) {
					formBounds.Y = workingArea.Y;
				}
				else if (formBounds.Top > virtualScreen.Y) {
					formBounds.Y = workingArea.Bottom - formBounds.Height;
				}
			}
			return formBounds;
		}
		/// <summary>
		/// StartPosition is forced to Manual so the form keeps the assigned bounds instead of being
		/// repositioned when it is shown.
		/// </summary>
		public void OnEndDeserializing(string restoredVersion) {
			Form.StartPosition = FormStartPosition.Manual;
            FormWindowState state = Form.WindowState;
            // A form already in Normal state gets the saved bounds at once. Otherwise bounds are
            // applied only after a differing saved state has been set. For example, a form that is
            // already Maximized, with Maximized saved, receives no bounds at all.
            if (state == FormWindowState.Normal) {
                Form.Bounds = CalcScreenBounds(RestoreBounds);
            }
            if (state != WindowState) {
                Form.WindowState = WindowState;
                if (state != FormWindowState.Normal) {
                    Form.Bounds = CalcScreenBounds(RestoreBounds);
                }
            }
            // Only on more than one monitor is a maximized form moved to the saved screen, found
            // by device name. The primary screen is skipped, and the move needs a created window
            // handle.
            if (Form.WindowState == FormWindowState.Maximized && SystemInformation.MonitorCount > 1)
            {
                Screen useScreen = FindScreen(MaximizedScreen);
				if (useScreen != null && !useScreen.Primary && Form.IsHandleCreated)
                {
                    MoveToScreen(Form.Handle, useScreen);
                }
            } 
        }

		/// <summary>
		/// Captures the placement before saving. A Normal form stores Form.Bounds; a maximized or
		/// minimized form stores RestoreBounds, its restored size. Minimized is saved as Normal,
		/// and the screen name is recorded only when the form is maximized.
		/// </summary>
		public void OnStartSerializing() {
            RestoreBounds = Form.WindowState == FormWindowState.Normal ? Form.Bounds : Form.RestoreBounds;
            WindowState = Form.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : Form.WindowState;
            MaximizedScreen = Form.WindowState == FormWindowState.Maximized ? GetScreen(Form) : string.Empty;
		}
		/// <summary>
		/// Compares device names ignoring case and returns null when no current screen has the
		/// saved name.
		/// </summary>
		private static Screen FindScreen(string name) {
            return Array.Find<Screen>(Screen.AllScreens, delegate (Screen x) {
                return name.Equals(x.DeviceName, StringComparison.InvariantCultureIgnoreCase);
            });
		}
		/// <summary>
		/// Returns the name of the screen that holds the largest part of the form's bounds. With
		/// one monitor, or a null form, it returns string.Empty.
		/// </summary>
		private static string GetScreen(Form form) {
            if (SystemInformation.MonitorCount > 1 && form != null)
            {
                Screen screen = Screen.FromRectangle(form.Bounds);
				if (screen != null)
                {
                    return screen.DeviceName;
                }
            }
            return string.Empty;
        }
		/// <summary>
		/// With one monitor the system-wide working area is used; with several, the working area of
		/// the screen containing most of the rectangle.
		/// </summary>
		private static System.Drawing.Rectangle GetScreenWorkingArea(System.Drawing.Rectangle screenRect) {
			if (SystemInformation.MonitorCount <= 1)
			{
				return SystemInformation.WorkingArea;
			}
			return Screen.FromRectangle(screenRect).WorkingArea;
		}
		/// <summary>
		/// On several monitors this returns the bounds of the one screen containing most of the
		/// rectangle, not the whole desktop.
		/// </summary>
		private static System.Drawing.Rectangle GetVirtualScreen(System.Drawing.Rectangle screenRect) {
			if (SystemInformation.MonitorCount <= 1)
			{
				return SystemInformation.VirtualScreen;
			}
			return Screen.FromRectangle(screenRect).Bounds;
		}
		/// <summary>
		/// Resizes the window to fill the target screen's working area through the native
		/// MoveWindow call, with repainting. It returns false for a null screen or when the native
		/// call fails.
		/// </summary>
		private static bool MoveToScreen(IntPtr hWnd, Screen screen) {
			if (screen == null) {
				return false;
			}
			System.Drawing.Rectangle workingArea = screen.WorkingArea;
			return DevExpress.Utils.Drawing.Helpers.NativeMethods.MoveWindow(hWnd, workingArea.Left, workingArea.Top, workingArea.Width, workingArea.Height, true);
		}
		/// <summary>
		/// A form that overlaps the screen needs moving only when part of its width lies outside. A
		/// form with no overlap needs moving when it starts left of the screen or ends past its
		/// right edge. Example: screen 0..1920, form X=1800 with width 400 overlaps by 120, less
		/// than 400, so it moves.
		/// </summary>
		private static bool NeedMoveFormHorizontally(System.Drawing.Rectangle intersection, System.Drawing.Rectangle virtualScreen, System.Drawing.Rectangle formBounds) {
            if (!intersection.IsEmpty)
            {
                return intersection.Width < formBounds.Width;
            }
            if (virtualScreen.X > formBounds.X)
            {
                return true;
            }
            return formBounds.Right > virtualScreen.Right;
        }
		/// <summary>
		/// Applies the same test as NeedMoveFormHorizontally to the vertical axis, using Y, Height
		/// and Bottom.
		/// </summary>
		private static bool NeedMoveFormVertically(System.Drawing.Rectangle intersection, System.Drawing.Rectangle virtualScreen, System.Drawing.Rectangle formBounds) {
            if (!intersection.IsEmpty)
            {
                return intersection.Height < formBounds.Height;
            }
            if (virtualScreen.Y > formBounds.Y)
            {
                return true;
            }
            return formBounds.Bottom > virtualScreen.Bottom;
        }
		#endregion
	}

    /// <summary>
    /// Pairs a short Id with a Name; both stay settable after construction.
    /// </summary>
    public class CoreMandant {
        public CoreMandant(short id, string name) {
            Id = id;
            Name = name;
        }

        public short Id { get; set; }
        public string Name { get; set; }
    }
    /// <summary>
    /// Holds four SQL Server connection fields and rebuilds a connection string from them. Other
    /// keywords in a parsed string, such as integrated security or timeouts, are not kept.
    /// </summary>
    public class ConnectionData : IConnectionData {
        #region constructors
        public ConnectionData() { }
        /// <summary>
        /// The builder throws here for a malformed connection string.
        /// </summary>
        public ConnectionData(string connectionstring) {
            System.Data.SqlClient.SqlConnectionStringBuilder builder = new System.Data.SqlClient.SqlConnectionStringBuilder();
            builder.ConnectionString = connectionstring;
            DataSource = builder.DataSource;
            InitialCatalog = builder.InitialCatalog;
            UserID = builder.UserID;
            Password = builder.Password;
        }
        public ConnectionData(string server, string database, string user, string password) {
            DataSource = server;
            InitialCatalog = database;
            UserID = user;
            Password = password;
        }
        #endregion

        #region properties
        public string DataSource { get; private set; }
        public string InitialCatalog { get; private set; }
        public string Password { get; private set; }
        public string UserID { get; private set; }
        #endregion

        #region methods
        public string GetConnectionString() => GetConnectionStringBuilder().ConnectionString;
        internal System.Data.SqlClient.SqlConnectionStringBuilder GetConnectionStringBuilder() {
            System.Data.SqlClient.SqlConnectionStringBuilder builder = new System.Data.SqlClient.SqlConnectionStringBuilder();
            builder.DataSource = DataSource;
            builder.InitialCatalog = InitialCatalog;
            builder.UserID = UserID;
            builder.Password = Password;
            return builder;
        }

        public override string ToString() => GetConnectionString();
        /// <summary>
        /// Two instances are equal when all four fields match under ordinal, case-sensitive
        /// comparison. GetHashCode mixes the same four fields, so equal instances hash alike.
        /// </summary>
        public override bool Equals(object obj) {
            if (obj is ConnectionData cd)
                return this.DataSource == cd.DataSource && this.InitialCatalog == cd.InitialCatalog && this.Password == cd.Password && this.UserID == cd.UserID;
            else return false;
        }
        public override int GetHashCode() {
            var hashCode = 1543655069;
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(DataSource);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(InitialCatalog);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Password);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(UserID);
            return hashCode;
        }

        /// <summary>
        /// Returns a connection that is already open, which the caller then owns and must dispose.
        /// If Open fails, the exception propagates and no connection is returned.
        /// </summary>
        public System.Data.IDbConnection CreateConnection() {
            System.Data.IDbConnection conn = new System.Data.SqlClient.SqlConnection(GetConnectionString());
            conn.Open();
            return conn;
        }
        #endregion
    }
    /// <summary>
    /// Holds a key, a plugin and a parameter object for a form. The internal constructor copies
    /// them from another FormTag or from a clsFormTag; any other input leaves all three null.
    /// </summary>
    public class FormTag {
        #region constructor
        public FormTag() { }
        public FormTag(string key, object parameter) {
            Key = key;
            ParameterSource = parameter;
        }
        internal FormTag(object basis) {
            if (basis != null) {
                if (basis is FormTag)
                {
                    Key = (basis as FormTag).Key;
                    Plugin = (basis as FormTag).Plugin;
                    ParameterSource = (basis as FormTag).ParameterSource;
                }
                else if (basis is renralin.console.shared.clsFormTag)
                {
                    Key = (basis as renralin.console.shared.clsFormTag).FormKey;
                    Plugin = (basis as renralin.console.shared.clsFormTag).Plugin;
                    ParameterSource = (basis as renralin.console.shared.clsFormTag).Parameter;
                }
            }
        }

        #endregion

        #region properties
        public string Key { get; private set; }
        public console.plugins.@interface.clsAvailablePlugin Plugin { get; private set; }
        public object ParameterSource { get; private set; }

        #endregion

        #region methods overrides
        /// <summary>
        /// Equal when the key, plugin and parameter all match, with plugin and parameter compared
        /// by their own Equals. GetHashCode combines the same three values.
        /// </summary>
        public override bool Equals(object obj) {
            return obj is FormTag tag &&
                   Key == tag.Key &&
                   EqualityComparer<console.plugins.@interface.clsAvailablePlugin>.Default.Equals(Plugin, tag.Plugin) &&
                   EqualityComparer<object>.Default.Equals(ParameterSource, tag.ParameterSource);
        }
        public override int GetHashCode() {
            var hashCode = 954295723;
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Key);
            hashCode = hashCode * -1521134295 + EqualityComparer<console.plugins.@interface.clsAvailablePlugin>.Default.GetHashCode(Plugin);
            hashCode = hashCode * -1521134295 + EqualityComparer<object>.Default.GetHashCode(ParameterSource);
            return hashCode;
        }
        #endregion

        /// <summary>
        /// Returns ParameterSource when it already is a T. If instead its text contains ":=", a new
        /// T is built and each readable, writable property whose name followed by ":=" appears in
        /// the text is filled from the value gsParamStr reads for it. Any other case, or a failure
        /// outside the per-property step, yields default(T).
        /// </summary>
        public T GetParameter<T>() {
            	try {
            		if (ParameterSource != null && ParameterSource is T t)
            			return t;
            		else if (ParameterSource != null && !string.IsNullOrWhiteSpace(ParameterSource.ToString()) && ParameterSource.ToString().Contains(":=")) {
            			// A T without a public parameterless constructor throws here, which makes
            			// the method return default(T).
            			T obj = (T)Activator.CreateInstance(typeof(T));
            			System.Reflection.PropertyInfo[] props = obj.GetType().GetProperties();
            			var txt = ParameterSource.ToString();
            			foreach (var pi in props.Where(p => p.CanWrite && p.CanRead)) {
            				// Property names are matched case-insensitively, with both the text
            				// and the name lower-cased.
            				if (txt.ToLower().Contains($"{pi.Name.ToLower()}:=")) {
								var val = bravovel.globals.shared.Misc.GlobalMisc.gsParamStr(pi.Name.ToLower(), txt, ":=", ';');
            					if (val != null) {
            						try {
            							// A value that cannot be converted leaves that property as
            							// constructed and breaks into an attached debugger; the
            							// remaining properties are still processed.
            							var conv = Convert.ChangeType(val, pi.PropertyType);
            							pi.SetValue(obj, conv);
            						}
            						catch (Exception ex) { if (System.Diagnostics.Debugger.IsAttached) System.Diagnostics.Debugger.Break(); }
            					}
            				}
            			}
            			return obj;
            		}
            	}
            	catch (Exception ex) { }
                return default(T);
        }
	}
}
