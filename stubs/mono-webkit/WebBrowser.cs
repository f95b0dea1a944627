// STAND-IN for Mono's WebKit browser engine ("mono-webkit", Mono.WebKit.WebBrowser), a renderer
// that is not packaged here. Mono's WebBrowser control loads it when MONO_BROWSER_ENGINE=webkit.
// It renders nothing: a navigation to a local file reads the page and raises the load events
// Mono's WebBrowser waits for, so IsBusy turns False and DocumentCompleted fires.
using System;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser, INavigation
    {
        bool bLoaded;
        string sPageText = "";

        public event AlertEventHandler Alert;
        public event ContextMenuEventHandler ContextMenuShown;
        public event CreateNewWindowEventHandler CreateNewWindow;
        public event EventHandler Focus;
        public event NodeEventHandler KeyDown, KeyPress, KeyUp;
        public event LoadCommitedEventHandler LoadCommited;
        public event LoadFinishedEventHandler LoadFinished;
        public event LoadStartedEventHandler LoadStarted;
        public event NodeEventHandler MouseClick, MouseDoubleClick, MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
        public event NavigationRequestedEventHandler NavigationRequested;
        public event ProgressChangedEventHandler ProgressChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event StatusChangedEventHandler StatusChanged;

        public bool Load(IntPtr hHandle, int iWidth, int iHeight) { bLoaded = true; return true; }
        public bool Initialized { get { return bLoaded; } }
        public INavigation Navigation { get { return this; } }
        public IDocument Document { get { return null; } }
        public IWindow Window { get { return null; } }
        public bool Offline { get; set; }

        /// <summary>Reads the page (a local file; other addresses give an empty page) and reports it loaded.</summary>
        public void Go(string sUrl)
        {
            var oStarted = new LoadStartedEventArgs(sUrl, "");
            if (LoadStarted != null) LoadStarted(this, oStarted);
            if (oStarted.Cancel) return;
            try
            {
                var oUri = new Uri(sUrl);
                sPageText = oUri.IsFile ? System.IO.File.ReadAllText(oUri.LocalPath) : "";
            }
            catch (System.Exception) { sPageText = ""; }
            if (LoadCommited != null) LoadCommited(this, new LoadCommitedEventArgs(sUrl));
            if (ProgressChanged != null) ProgressChanged(this, new ProgressChangedEventArgs(1, 1));
            if (LoadFinished != null) LoadFinished(this, new LoadFinishedEventArgs(sUrl));
        }
        public void Go(string sUrl, LoadFlags eFlags) { Go(sUrl); }
        public void Render(string sHtml) { sPageText = sHtml; }
        public void Render(string sHtml, string sUri, string sContentType) { sPageText = sHtml; }
        public void Render(byte[] aData) { sPageText = System.Text.Encoding.UTF8.GetString(aData); }

        // Nothing is drawn and there is no history or focus to keep.
        public void Activate() { }
        public void Deactivate() { }
        public void ExecuteScript(string sScript) { }
        public void FocusIn(FocusOption eFocus) { }
        public void FocusOut() { }
        public void Resize(int iWidth, int iHeight) { }
        public void Shutdown() { bLoaded = false; }
        public bool Back() { return false; }
        public bool Forward() { return false; }
        public void Go(int iIndex) { }
        public void Go(int iIndex, bool bRelative) { }
        public void Home() { }
        public void Reload() { }
        public void Reload(ReloadOption eOption) { }
        public void Stop() { }
        public bool CanGoBack { get { return false; } }
        public bool CanGoForward { get { return false; } }
        public int HistoryCount { get { return 0; } }
    }
}
