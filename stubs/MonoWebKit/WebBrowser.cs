// Stand-in for a browser engine of Mono's WebBrowser control: Mono has none here (without one it
// falls back to an engine that loads nothing), and with MONO_BROWSER_ENGINE=webkit it loads the
// assembly mono-webkit and its type Mono.WebKit.WebBrowser. This plain engine fetches each page
// over HTTP and reports the navigation (started, which the control may cancel; committed;
// finished) as an engine does; it renders nothing and has no document model.
using System;
using System.Net;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser, INavigation
    {
        private bool initialized;
        private string current;
        private string page;

        public WebBrowser() { }

        public bool Load(IntPtr handle, int width, int height) { initialized = true; return true; }
        public void Shutdown() { }
        public void FocusIn(FocusOption focus) { }
        public void FocusOut() { }
        public void Activate() { }
        public void Deactivate() { }
        public void Resize(int width, int height) { }
        public void Render(byte[] data) { page = System.Text.Encoding.UTF8.GetString(data); }
        public void Render(string html) { page = html; }
        public void Render(string html, string uri, string contentType) { page = html; }
        public void ExecuteScript(string script) { }

        public bool Initialized { get { return initialized; } }
        public IWindow Window { get { return null; } }
        public IDocument Document { get { return null; } }
        public bool Offline { get; set; }
        public INavigation Navigation { get { return this; } }

        /// <summary>The text of the page last loaded.</summary>
        public string Page { get { return page; } }

        public event NodeEventHandler KeyDown { add { } remove { } }
        public event NodeEventHandler KeyPress { add { } remove { } }
        public event NodeEventHandler KeyUp { add { } remove { } }
        public event NodeEventHandler MouseClick { add { } remove { } }
        public event NodeEventHandler MouseDoubleClick { add { } remove { } }
        public event NodeEventHandler MouseDown { add { } remove { } }
        public event NodeEventHandler MouseEnter { add { } remove { } }
        public event NodeEventHandler MouseLeave { add { } remove { } }
        public event NodeEventHandler MouseMove { add { } remove { } }
        public event NodeEventHandler MouseUp { add { } remove { } }
        public event EventHandler Focus { add { } remove { } }
        public event CreateNewWindowEventHandler CreateNewWindow { add { } remove { } }
        public event AlertEventHandler Alert { add { } remove { } }
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged { add { } remove { } }
        public event LoadFinishedEventHandler LoadFinished;
        public event StatusChangedEventHandler StatusChanged { add { } remove { } }
        public event SecurityChangedEventHandler SecurityChanged { add { } remove { } }
        public event ContextMenuEventHandler ContextMenuShown { add { } remove { } }
        public event NavigationRequestedEventHandler NavigationRequested { add { } remove { } }

        public bool CanGoBack { get { return false; } }
        public bool CanGoForward { get { return false; } }
        public bool Back() { return false; }
        public bool Forward() { return false; }
        public void Home() { }
        /// <summary>
        /// Fetches the current page again. As with a real engine a reload is no new navigation: it
        /// reports only the finished load, nothing the control could cancel or take as navigated.
        /// Mono's WinForms reloads whenever the control's Enabled state changes (Control.OnEnabledChanged
        /// calls Refresh), as when a modal dialog disables the windows below it.
        /// </summary>
        public void Reload()
        {
            if (current == null) return;
            page = Fetch(current);
            LoadFinished?.Invoke(this, new LoadFinishedEventArgs(current));
        }
        public void Reload(ReloadOption option) { Reload(); }
        public void Stop() { }
        public void Go(int index) { }
        public void Go(int index, bool relative) { }
        public void Go(string url, LoadFlags flags) { Go(url); }
        public int HistoryCount { get { return current == null ? 0 : 1; } }

        public void Go(string url)
        {
            var started = new LoadStartedEventArgs(url, "");
            LoadStarted?.Invoke(this, started);
            if (started.Cancel) return;
            page = Fetch(url);
            current = url;
            LoadCommited?.Invoke(this, new LoadCommitedEventArgs(url));
            LoadFinished?.Invoke(this, new LoadFinishedEventArgs(url));
        }

        private static string Fetch(string url)
        {
            try
            {
                using (var client = new WebClient { Encoding = System.Text.Encoding.UTF8 })
                    return url.StartsWith("about:", StringComparison.OrdinalIgnoreCase) ? "" : client.DownloadString(url);
            }
            catch (WebException)
            {
                return "";
            }
        }
    }
}
