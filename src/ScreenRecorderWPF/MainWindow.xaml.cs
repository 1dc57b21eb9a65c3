/*
 * Records the screen to MP4 by turning the window's choices into an ffmpeg command line: a
 * monitor, a single window or a dragged region, plus frame rate, optional scaling, system audio
 * and microphone. ffmpeg runs as a child process while the window hides, and BtnStart_Click stays
 * suspended until ffmpeg exits. It then cleans up, restores the window and reports the result.
 * System audio comes from NAudio's WASAPI loopback and is written into a uniquely named pipe that
 * ffmpeg reads as raw PCM, while ffmpeg reads the microphone itself through DirectShow. Stop
 * writes "q" to ffmpeg's stdin. Language, theme and output folder persist as small text files
 * under roaming AppData. Closing hides the window to a tray icon, and only the tray's Exit really
 * shuts down.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Net.Http;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Threading;
using FFMpegCore;
using NAudio.Wave;
using System.Windows.Forms;
using Drawing = System.Drawing;
using Imaging = System.Drawing.Imaging;
using Media = System.Windows.Media;
using WinMsgBox = System.Windows.MessageBox;
using WindowsInteropBitmap = System.Windows.Interop.Imaging;
using MediaImaging = System.Windows.Media.Imaging;
using Application = System.Windows.Application;
using Button = System.Windows.Controls.Button;
using Color = System.Windows.Media.Color;
using Brushes = System.Windows.Media.Brushes;

namespace ScreenRecorderWPF;

public partial class MainWindow : Window
{
    /// <summary>
    /// Shown in the version label and compared with the remote version in CheckForUpdateAsync
    /// through Version.TryParse, so it must stay a parseable dotted version.
    /// </summary>
    private const string AppVersion = "1.3.6";
    /// <summary>
    /// Whitelist for the saved language file: LoadLanguage ignores any other content. The Czech
    /// code is "cz", not the ISO "cs", which LoadLanguage maps explicitly.
    /// </summary>
    private static readonly string[] LangCodes = ["sk", "en", "cz", "de"];

    // ── translations ──────────────────────────────────────────────────────────
    private static readonly Dictionary<string, Dictionary<string, string>> TR = new()
    {
        ["sk"] = new()
        {
            ["start"]="⏺ Spustiť nahrávanie",        ["stop"]="⏹ Zastaviť",
            ["donate"]="♥  Podporte vývoj",           ["subtitle"]="Nahraj obrazovku do MP4 — bez vodoznaku",
            ["capture_area"]="OBLASŤ SNÍMANIA",       ["monitor_lbl"]="Monitor:",
            ["quality"]="KVALITA",                    ["frame_rate"]="Snímková frekvencia",
            ["resolution"]="Rozlíšenie",              ["audio"]="ZVUK",
            ["fullscreen"]="Celá obrazovka",          ["res_native"]="Natívne (odporúčané)",
            ["rec_audio"]="Nahrávať zvuk systému",    ["output_folder"]="VÝSTUPNÝ PRIEČINOK",
            ["ready"]="Pripravené na nahrávanie",     ["recording"]="Nahrávanie…",
            ["rec_saved"]="Uložené",                  ["rec_error"]="Nahrávanie zlyhalo",
            ["window_label"]="Okno",                  ["mic_label"]="Zahrnúť mikrofón",
            ["region_label"]="Región",                ["select_region"]="Vybrať oblasť",
            ["region_none"]="Oblasť nevybratá — kliknite Vybrať oblasť",
            ["region_set"]="Oblasť: {0} × {1} px",    ["mic_device_label"]="Zariadenie mikrofónu:",
            ["update_msg"]="↑ Dostupná nová verzia v{0}  —", ["update_download"]="Stiahnuť ↗",
            ["region_hint"]="Presuňte myš na výber oblasti  ·  ESC pre zrušenie",
        },
        ["en"] = new()
        {
            ["start"]="⏺ Start Recording",           ["stop"]="⏹ Stop",
            ["donate"]="♥  Support development",      ["subtitle"]="Record your screen to MP4 — no watermark, no upload",
            ["capture_area"]="CAPTURE AREA",          ["monitor_lbl"]="Monitor:",
            ["quality"]="QUALITY",                    ["frame_rate"]="Frame Rate",
            ["resolution"]="Resolution",              ["audio"]="AUDIO",
            ["fullscreen"]="Full screen",             ["res_native"]="Native (recommended)",
            ["rec_audio"]="Record system audio",      ["output_folder"]="OUTPUT FOLDER",
            ["ready"]="Ready to record",              ["recording"]="Recording…",
            ["rec_saved"]="Saved",                    ["rec_error"]="Recording failed",
            ["window_label"]="Window",                ["mic_label"]="Include microphone",
            ["region_label"]="Region",                ["select_region"]="Select Region",
            ["region_none"]="No region selected — click Select Region",
            ["region_set"]="Region: {0} × {1} px",  ["mic_device_label"]="Microphone device:",
            ["update_msg"]="↑ New version v{0} available  —", ["update_download"]="Download ↗",
            ["region_hint"]="Drag to select area  ·  ESC to cancel",
        },
        ["cz"] = new()
        {
            ["start"]="⏺ Spustit nahrávání",         ["stop"]="⏹ Zastavit",
            ["donate"]="♥  Podporte vývoj",           ["subtitle"]="Nahrajte obrazovku do MP4 — bez vodoznaku",
            ["capture_area"]="OBLAST SNÍMÁNÍ",        ["monitor_lbl"]="Monitor:",
            ["quality"]="KVALITA",                    ["frame_rate"]="Snímková frekvence",
            ["resolution"]="Rozlišení",               ["audio"]="ZVUK",
            ["fullscreen"]="Celá obrazovka",          ["res_native"]="Nativní (doporučeno)",
            ["rec_audio"]="Nahrávat zvuk systému",    ["output_folder"]="VÝSTUPNÍ SLOŽKA",
            ["ready"]="Připraveno k nahrávání",       ["recording"]="Nahrávání…",
            ["rec_saved"]="Uloženo",                  ["rec_error"]="Nahrávání selhalo",
            ["window_label"]="Okno",                  ["mic_label"]="Zahrnout mikrofon",
            ["region_label"]="Region",                ["select_region"]="Vybrat oblast",
            ["region_none"]="Oblast nevybrána — klikněte Vybrat oblast",
            ["region_set"]="Oblast: {0} × {1} px",   ["mic_device_label"]="Zařízení mikrofonu:",
            ["update_msg"]="↑ Dostupná nová verze v{0}  —", ["update_download"]="Stáhnout ↗",
            ["region_hint"]="Přetáhněte myš pro výběr oblasti  ·  ESC pro zrušení",
        },
        ["de"] = new()
        {
            ["start"]="⏺ Aufnahme starten",          ["stop"]="⏹ Stopp",
            ["donate"]="♥  Entwicklung unterstützen", ["subtitle"]="Bildschirm als MP4 aufnehmen — kein Wasserzeichen",
            ["capture_area"]="AUFNAHMEBEREICH",       ["monitor_lbl"]="Monitor:",
            ["quality"]="QUALITÄT",                   ["frame_rate"]="Bildrate",
            ["resolution"]="Auflösung",               ["audio"]="AUDIO",
            ["fullscreen"]="Vollbild",                ["res_native"]="Nativ (empfohlen)",
            ["rec_audio"]="Systemton aufnehmen",      ["output_folder"]="AUSGABEORDNER",
            ["ready"]="Bereit zum Aufnehmen",         ["recording"]="Aufnahme…",
            ["rec_saved"]="Gespeichert",              ["rec_error"]="Aufnahme fehlgeschlagen",
            ["window_label"]="Fenster",               ["mic_label"]="Mikrofon einschließen",
            ["region_label"]="Region",                ["select_region"]="Region auswählen",
            ["region_none"]="Keine Region — klicken Sie Region auswählen",
            ["region_set"]="Region: {0} × {1} px",   ["mic_device_label"]="Mikrofongerät:",
            ["update_msg"]="↑ Neue Version v{0} verfügbar  —", ["update_download"]="Herunterladen ↗",
            ["region_hint"]="Ziehen Sie die Maus zum Auswählen  ·  ESC zum Abbrechen",
        },
    };

    /// <summary>
    /// Kept apart from settings.dat and written by SaveLanguage as soon as the language changes,
    /// not when the window closes.
    /// </summary>
    private string LangPath => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppDataDir, "lang.dat");

    /// <summary>
    /// Looks in the current language first, then in English, then falls back to the key itself, so
    /// a missing entry shows as raw key text instead of throwing; with _lang "de", T("xyz") returns
    /// "xyz".
    /// </summary>
    private string T(string key) =>
        TR.TryGetValue(_lang, out var dict) && dict.TryGetValue(key, out var val) ? val
        : TR["en"].TryGetValue(key, out var eng) ? eng : key;

    // ── state ─────────────────────────────────────────────────────────────────
    private const string AppDataDir = "ScreenRecorder";
    private bool _isDark;
    /// <summary>
    /// Blocks a second start while one recording is in progress; StopRecordingUI is the only place
    /// that clears it.
    /// </summary>
    private bool _isRecording;
    /// <summary>
    /// Non-null only while BtnStart_Click is waiting for ffmpeg; BtnStop_Click, ExitApp and
    /// OnClosed use it to reach the running process.
    /// </summary>
    private Process? _ffmpegProcess;
    /// <summary>
    /// The loopback capture and pipe are created for each recording that includes system audio and
    /// are disposed in BtnStart_Click's finally block.
    /// </summary>
    private WasapiLoopbackCapture? _loopbackCapture;
    private NamedPipeServerStream? _audioPipe;
    /// <summary>
    /// Ticks on the UI thread once a second to refresh the elapsed-time label; started and stopped
    /// together with a recording.
    /// </summary>
    private readonly DispatcherTimer _timer = new() { Interval = TimeSpan.FromSeconds(1) };
    private DateTime _recStart;
    private NotifyIcon? _tray;
    /// <summary>
    /// Lets Window_Closing tell a real exit from the tray apart from the close button, which only
    /// hides the window.
    /// </summary>
    private bool _exiting;
    /// <summary>
    /// A width of 0 means no region has been picked; it is never written to settings, so it lasts
    /// only for this session.
    /// </summary>
    private Drawing.Rectangle _captureRegion;
    private string _currentFile = "";
    /// <summary>
    /// Empty when no ffmpeg.exe was found; both the microphone listing and BtnStart_Click check it
    /// before launching anything.
    /// </summary>
    private string _ffmpegExe = "";
    /// <summary>
    /// Replaced in the constructor by LoadLanguage before any text is applied.
    /// </summary>
    private string _lang = "sk";
    /// <summary>
    /// Empty means unset; the constructor then falls back to the Desktop folder.
    /// </summary>
    private string _outFolderPath = "";

    /// <summary>
    /// Kept in the same order as comboWindow's items; PopulateWindows clears and refills both
    /// together.
    /// </summary>
    private readonly List<WindowEntry> _windows = [];
    /// <summary>
    /// One top-level window offered in window mode, captured at enumeration time.
    /// </summary>
    private class WindowEntry
    {
        public IntPtr Handle { get; init; }
        public string Title { get; init; } = "";
        public string ProcessName { get; init; } = "";
        /// <summary>
        /// Settable because UpdateWindowPreview refreshes it with the window's current position.
        /// </summary>
        public RECT Bounds { get; set; }
        /// <summary>
        /// The combo box shows this text; when the process name lookup failed, only the title
        /// appears.
        /// </summary>
        public override string ToString()
            => string.IsNullOrEmpty(ProcessName) ? Title : $"[{ProcessName}]  {Title}";
    }

    // ── init ──────────────────────────────────────────────────────────────────
    public MainWindow()
    {
        // The language must be known before any T() call, and LoadSettings must run before
        // ApplyTheme because it sets _isDark. SetOutFolder inside LoadSettings also needs the
        // controls that InitializeComponent creates.
        _lang = LoadLanguage();
        InitializeComponent();
        FindFfmpegExe();
        LoadSettings();
        ApplyTheme();
        UpdateProUI();
        ApplyLanguage();
        PopulateMonitors();
        // Only applies when settings.dat gave no folder, or gave an empty one.
        if (_outFolderPath == "") SetOutFolder(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
        // Not awaited; CheckForUpdateAsync swallows its own failures, so startup never waits on or
        // breaks because of the network.
        _ = CheckForUpdateAsync();
        _timer.Tick += Timer_Tick;
        InitTray();
    }

    // ── window/region capture helpers ─────────────────────────────────────────
    private void PopulateWindows()
    {
        // Remembers the selection by handle so that a refresh keeps the same window selected if it
        // still exists.
        var currentHandle = (comboWindow.SelectedItem as WindowEntry)?.Handle ?? IntPtr.Zero;
        _windows.Clear();
        comboWindow.Items.Clear();
        // The desktop shell window and this app's own window are left out of the list.
        IntPtr shell = GetShellWindow();
        IntPtr myHandle = new WindowInteropHelper(this).Handle;
        // EnumWindows calls the callback synchronously on this thread, so it can fill the combo
        // box directly; returning true continues the enumeration.
        EnumWindows((hWnd, _) =>
        {
            if (!IsWindowVisible(hWnd)) return true;
            if (hWnd == shell || hWnd == myHandle) return true;
            // Windows with the tool-window extended style, such as floating palettes, are skipped.
            int exStyle = GetWindowLong(hWnd, GWL_EXSTYLE);
            if ((exStyle & WS_EX_TOOLWINDOW) != 0) return true;
            // Windows without a title, or with only whitespace, are skipped.
            int len = GetWindowTextLength(hWnd);
            if (len < 1) return true;
            var sb = new StringBuilder(len + 1);
            GetWindowText(hWnd, sb, sb.Capacity);
            string title = sb.ToString().Trim();
            if (string.IsNullOrEmpty(title)) return true;
            RECT bounds = new();
            // A minimized window keeps all-zero bounds and skips the size check, so it is still
            // listed; BtnStart_Click restores it before reading real bounds.
            if (!IsIconic(hWnd))
            {
                // DWM's extended frame bounds leave out the invisible resize border; when that
                // call returns a failing HRESULT, the plain window rectangle is used instead.
                if (DwmGetWindowAttribute(hWnd, DWMWA_EXTENDED_FRAME_BOUNDS, out bounds,
                        Marshal.SizeOf<RECT>()) != 0)
                    GetWindowRect(hWnd, out bounds);
                int w = bounds.Right - bounds.Left;
                int h = bounds.Bottom - bounds.Top;
                // Anything under 50 px on either side is dropped as too small to be a real capture
                // target.
                if (w < 50 || h < 50) return true;
            }
            string procName = "";
            // The process can exit or deny access between enumeration and lookup; the exception is
            // swallowed and the entry keeps an empty process name.
            try { GetWindowThreadProcessId(hWnd, out uint pid); procName = Process.GetProcessById((int)pid).ProcessName; }
            catch { }
            var entry = new WindowEntry { Handle = hWnd, Title = title, ProcessName = procName, Bounds = bounds };
            _windows.Add(entry);
            comboWindow.Items.Add(entry);
            return true;
        }, IntPtr.Zero);

        // Falls back to the first entry, or to no selection if the list is empty, when the earlier
        // window has gone.
        var restored = _windows.FirstOrDefault(w => w.Handle == currentHandle);
        comboWindow.SelectedItem = restored ?? (comboWindow.Items.Count > 0 ? comboWindow.Items[0] : null);
    }

    private void ComboWindow_SelectionChanged(object sender, SelectionChangedEventArgs e)
        => UpdateWindowPreview();

    private void UpdateWindowPreview()
    {
        // With nothing selected, the preview is hidden.
        if (comboWindow.SelectedItem is not WindowEntry win) { borderWindowPreview.Visibility = Visibility.Collapsed; return; }
        // Bounds is updated to the DWM rectangle when available. The bitmap is sized from the full
        // GetWindowRect because PrintWindow draws the whole window, border included.
        GetWindowRect(win.Handle, out RECT full);
        int dwmRes = DwmGetWindowAttribute(win.Handle, DWMWA_EXTENDED_FRAME_BOUNDS, out RECT visible, Marshal.SizeOf<RECT>());
        win.Bounds = dwmRes == 0 ? visible : full;
        int w = full.Right - full.Left;
        int h = full.Bottom - full.Top;
        // A zero or negative size (for example a window that has just closed) hides the preview
        // instead of creating an invalid bitmap.
        if (w <= 0 || h <= 0) { borderWindowPreview.Visibility = Visibility.Collapsed; return; }
        try
        {
            // PrintWindow with PW_RENDERFULLCONTENT asks the window to render itself into the
            // bitmap's device context, so the preview comes from the window rather than from the
            // pixels on screen.
            using var bitmap = new Drawing.Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb);
            using var g = Drawing.Graphics.FromImage(bitmap);
            g.Clear(Drawing.Color.Transparent);
            IntPtr hdc = g.GetHdc();
            PrintWindow(win.Handle, hdc, PW_RENDERFULLCONTENT);
            // The HDC must be released before the bitmap is used again through GDI+.
            g.ReleaseHdc(hdc);
            // GetHbitmap creates a separate GDI object, and the finally block frees it with
            // DeleteObject even if the conversion to a WPF source throws.
            IntPtr hBitmap = bitmap.GetHbitmap();
            try
            {
                imgWindowPreview.Source = WindowsInteropBitmap.CreateBitmapSourceFromHBitmap(
                    hBitmap, IntPtr.Zero, Int32Rect.Empty,
                    MediaImaging.BitmapSizeOptions.FromEmptyOptions());
                borderWindowPreview.Visibility = Visibility.Visible;
            }
            finally { DeleteObject(hBitmap); }
        }
        catch { borderWindowPreview.Visibility = Visibility.Collapsed; }
    }

    /// <summary>
    /// Returns early if the event arrives before panelMonitor is assigned, which can happen while
    /// InitializeComponent is still loading the XAML.
    /// </summary>
    private void RbFullScreen_Checked(object sender, RoutedEventArgs e)
    {
        if (panelMonitor == null) return;
        panelMonitor.Visibility = Visibility.Visible;
        panelWindow.Visibility  = Visibility.Collapsed;
        panelRegion.Visibility  = Visibility.Collapsed;
    }

    /// <summary>
    /// Enumerates windows again on each switch into window mode, so the list reflects windows
    /// opened since last time.
    /// </summary>
    private void RbWindow_Checked(object sender, RoutedEventArgs e)
    {
        panelMonitor.Visibility = Visibility.Collapsed;
        panelWindow.Visibility  = Visibility.Visible;
        panelRegion.Visibility  = Visibility.Collapsed;
        PopulateWindows();
    }

    /// <summary>
    /// Shows either the size of the last chosen region or the prompt to pick one.
    /// </summary>
    private void RbRegion_Checked(object sender, RoutedEventArgs e)
    {
        panelMonitor.Visibility = Visibility.Collapsed;
        panelWindow.Visibility  = Visibility.Collapsed;
        panelRegion.Visibility  = Visibility.Visible;
        lblRegionInfo.Text = _captureRegion.Width > 0
            ? string.Format(T("region_set"), _captureRegion.Width, _captureRegion.Height)
            : T("region_none");
    }

    /// <summary>
    /// Calls the preview explicitly because PopulateWindows may reselect the same item, and then no
    /// SelectionChanged event fires to refresh the preview.
    /// </summary>
    private void BtnRefreshWindows_Click(object sender, RoutedEventArgs e)
    {
        PopulateWindows();
        UpdateWindowPreview();
    }

    /// <summary>
    /// Hides this window and waits 300 ms before opening the full-screen selector, so that this
    /// window has time to disappear before the selector opens.
    /// </summary>
    private async void BtnSelectRegion_Click(object sender, RoutedEventArgs e)
    {
        Hide();
        await Task.Delay(300);
        var selector = new RegionSelectorWindow();
        selector.tbHint.Text = T("region_hint");
        // ShowDialog blocks until the selector closes; the window is shown and activated again
        // whatever the outcome.
        bool accepted = selector.ShowDialog() == true;
        Show();
        WindowState = WindowState.Normal;
        Activate();
        // A canceled dialog or a zero-width selection keeps the previous region.
        if (accepted && selector.SelectedRegion.Width > 0)
        {
            _captureRegion = selector.SelectedRegion;
            lblRegionInfo.Text = string.Format(T("region_set"), _captureRegion.Width, _captureRegion.Height);
        }
    }

    // ── microphone ────────────────────────────────────────────────────────────
    private async void ChkMic_Checked(object sender, RoutedEventArgs e)
    {
        // The device list is filled only the first time the box is checked; after that, only the
        // refresh button reloads it.
        panelMic.Visibility = Visibility.Visible;
        if (comboMic.Items.Count == 0)
            await PopulateMicDevicesAsync();
    }

    private void ChkMic_Unchecked(object sender, RoutedEventArgs e)
        => panelMic.Visibility = Visibility.Collapsed;

    private async void BtnRefreshMic_Click(object sender, RoutedEventArgs e)
        => await PopulateMicDevicesAsync();

    /// <summary>
    /// Runs ffmpeg's DirectShow device listing and scrapes microphone names from its stderr; the
    /// list stays empty when ffmpeg is missing or anything throws.
    /// </summary>
    private async Task PopulateMicDevicesAsync()
    {
        comboMic.Items.Clear();
        if (string.IsNullOrEmpty(_ffmpegExe) || !File.Exists(_ffmpegExe)) return;
        try
        {
            var psi = new ProcessStartInfo
            {
                FileName               = _ffmpegExe,
                Arguments              = "-list_devices true -f dshow -i dummy",
                UseShellExecute        = false,
                RedirectStandardError  = true,
                CreateNoWindow         = true,
            };
            using var proc = Process.Start(psi)!;
            // Reads stderr to the end before waiting, so ffmpeg cannot stall on a full pipe
            // buffer. The wait is capped at 5 s and runs on a pool thread to keep the UI
            // responsive.
            string output = await proc.StandardError.ReadToEndAsync();
            await Task.Run(() => proc.WaitForExit(5000));

            // Every line after the one mentioning "audio devices" is treated as a device line,
            // except "Alternative name" lines. The first quoted text becomes the name, so a line
            // ending in "Microphone (USB)" adds Microphone (USB).
            bool inAudioSection = false;
            foreach (string line in output.Split('\n'))
            {
                string l = line.Trim();
                if (l.Contains("audio devices", StringComparison.OrdinalIgnoreCase))
                    inAudioSection = true;
                else if (inAudioSection && !l.Contains("Alternative name", StringComparison.OrdinalIgnoreCase))
                {
                    var match = Regex.Match(l, @"""([^""]+)""");
                    if (match.Success)
                        comboMic.Items.Add(match.Groups[1].Value);
                }
            }
        }
        catch { }

        // Selects the first device so that BtnStart_Click has a name to pass when the microphone
        // is enabled.
        if (comboMic.Items.Count > 0)
            comboMic.SelectedIndex = 0;
    }

    // ── helpers ───────────────────────────────────────────────────────────────
    private void FindFfmpegExe()
    {
        // A copy next to the executable takes priority over one in the app's AppData folder; if
        // neither exists, _ffmpegExe stays empty.
        string inApp     = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe");
        string inAppData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                        AppDataDir, "ffmpeg.exe");
        if (File.Exists(inApp))     _ffmpegExe = inApp;
        else if (File.Exists(inAppData)) _ffmpegExe = inAppData;

        // Points FFMpegCore's global options at the same folder that holds the ffmpeg.exe used
        // here.
        if (!string.IsNullOrEmpty(_ffmpegExe))
            GlobalFFOptions.Configure(new FFOptions
            {
                BinaryFolder = Path.GetDirectoryName(_ffmpegExe)!
            });
    }

    /// <summary>
    /// Items are added in Screen.AllScreens order, and BtnStart_Click indexes that same array by
    /// SelectedIndex, so the two orders must stay the same.
    /// </summary>
    private void PopulateMonitors()
    {
        comboMonitor.Items.Clear();
        foreach (var screen in Screen.AllScreens)
        {
            // Removes the device-path prefix, leaving names such as DISPLAY1 with the resolution
            // and a primary marker.
            string name = screen.DeviceName.Replace(@"\\.\", "");
            string primary = screen.Primary ? " [Primary]" : "";
            comboMonitor.Items.Add(new ComboBoxItem {
                Content = $"{name}  {screen.Bounds.Width}×{screen.Bounds.Height}{primary}"
            });
        }
        // Preselects the first monitor.
        comboMonitor.SelectedIndex = 0;
    }

    // ── output folder ─────────────────────────────────────────────────────────
    private void BtnOutFolder_Click(object sender, System.Windows.Input.MouseButtonEventArgs e)
    {
        using var dlg = new FolderBrowserDialog
        {
            Description = "Select Output Folder",
        };
        // On cancel, the folder stays unchanged.
        if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            SetOutFolder(dlg.SelectedPath);
    }

    /// <summary>
    /// Only updates the field and the label; the value reaches disk later, when SaveSettings runs
    /// on a theme toggle or on closing.
    /// </summary>
    private void SetOutFolder(string path)
    {
        _outFolderPath = path;
        lblOutFolder.Text = path;
    }

    // ── recording ─────────────────────────────────────────────────────────────
    private async void BtnStart_Click(object sender, RoutedEventArgs e)
    {
        // Ignores clicks during a recording, and _isRecording is set before the first await so
        // that a quick second click is also rejected.
        if (_isRecording) return;
        if (string.IsNullOrEmpty(_ffmpegExe) || !File.Exists(_ffmpegExe))
        {
            WinMsgBox.Show("ffmpeg.exe not found.", "Screen Recorder", MessageBoxButton.OK, MessageBoxImage.Error);
            return;
        }

        _isRecording = true;
        // The timestamp has one-second resolution; together with ffmpeg's -y, a second start
        // within the same second would overwrite that file.
        string ts = DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss");
        _currentFile = Path.Combine(_outFolderPath, $"recording_{ts}.mp4");

        // Maps the combo text to a frame rate; the strings must match the XAML items exactly, and
        // anything else, including no selection, gives 30.
        int fps = (comboFps.SelectedItem as ComboBoxItem)?.Content?.ToString() switch
        {
            "24 fps" => 24,
            "60 fps" => 60,
            _        => 30,
        };

        btnStart.Visibility = Visibility.Collapsed;
        btnStop.Visibility  = Visibility.Visible;
        btnStop.IsEnabled   = true;
        recDot.Fill         = new SolidColorBrush(Color.FromRgb(220, 38, 38));
        lblRecStatus.Text   = T("recording");
        lblRecFile.Text     = Path.GetFileName(_currentFile);
        _recStart           = DateTime.Now;
        _timer.Start();

        // Reads the UI state once, before any await, so later changes to the controls do not
        // affect this recording.
        bool useWindow = rbWindow.IsChecked == true;
        bool useRegion = rbRegion.IsChecked == true;
        bool recAudio  = chkAudio.IsChecked == true;
        bool recMic    = chkMic.IsChecked == true;
        string micDevice = comboMic.SelectedItem as string ?? "";

        // Build video input args
        string videoInput = "";
        string? videoError = null;
        string errorDetail = "";

        // Window mode: a minimized target is restored and brought forward, then given 600 ms to
        // reach its normal size before its bounds are read.
        if (useWindow)
        {
            if (comboWindow.SelectedItem is WindowEntry win)
            {
                if (IsIconic(win.Handle))
                {
                    ShowWindow(win.Handle, SW_RESTORE);
                    SetForegroundWindow(win.Handle);
                    await Task.Delay(600);
                }

                if (DwmGetWindowAttribute(win.Handle, DWMWA_EXTENDED_FRAME_BOUNDS, out RECT r, Marshal.SizeOf<RECT>()) != 0)
                    GetWindowRect(win.Handle, out r);

                int x = r.Left;
                int y = r.Top;
                // Sizes are rounded down to even numbers with a minimum of 2. For example, a width
                // of 1283 gives 1283 / 2 * 2 = 1282.
                int w = Math.Max(2, (r.Right  - r.Left) / 2 * 2);
                int h = Math.Max(2, (r.Bottom - r.Top)  / 2 * 2);
                // A width or height of 2 or less after rounding is treated as failure; for
                // example, a raw width of 3 becomes 2 and is rejected.
                if (w <= 2 || h <= 2) videoError = T("rec_error");
                else videoInput = $"-offset_x {x} -offset_y {y} -video_size {w}x{h} ";
            }
            else videoError = T("rec_error");
        }
        else if (useRegion)
        {
            // Region mode needs a region with positive width and height; the same even rounding is
            // then applied.
            if (_captureRegion.Width <= 0 || _captureRegion.Height <= 0)
                videoError = T("region_none");
            else
            {
                int w = Math.Max(2, _captureRegion.Width / 2 * 2);
                int h = Math.Max(2, _captureRegion.Height / 2 * 2);
                videoInput = $"-offset_x {_captureRegion.X} -offset_y {_captureRegion.Y} -video_size {w}x{h} ";
            }
        }
        else
        {
            // Full-screen mode captures the chosen monitor's bounds. If the index is out of range,
            // videoInput stays empty and gdigrab grabs the whole desktop.
            var screens = Screen.AllScreens;
            int idx = comboMonitor.SelectedIndex;
            if (idx >= 0 && idx < screens.Length)
            {
                var screen = screens[idx];
                int w = screen.Bounds.Width / 2 * 2;
                int h = screen.Bounds.Height / 2 * 2;
                videoInput = $"-offset_x {screen.Bounds.Left} -offset_y {screen.Bounds.Top} -video_size {w}x{h} ";
            }
        }

        // StopRecordingUI resets _isRecording and the timer; it uses only whether an error is
        // non-null, so the status shows the generic failure text.
        if (videoError != null)
        {
            Show();
            WindowState = WindowState.Normal;
            Activate();
            StopRecordingUI(false, videoError);
            return;
        }

        // Optional scale filter appended to the video filter chain; "Native" or an unknown entry
        // leaves it out.
        string resFilter = (comboRes.SelectedItem as ComboBoxItem)?.Content?.ToString() switch
        {
            "1920×1080" => ",scale=1920:1080",
            "1280×720"  => ",scale=1280:720",
            _           => "",
        };
        // setpts makes the video timestamps start at zero; with 720p chosen, the chain becomes
        // setpts=PTS-STARTPTS,scale=1280:720.
        string videoFilter = $"setpts=PTS-STARTPTS{resFilter}";

        // Build input list: video first, then system audio and microphone
        var inputs  = new List<string>();
        // Video is always input 0, which the filter graph addresses as [0:v]. videoInput ends in a
        // space so that -draw_mouse stays a separate argument.
        inputs.Add($"-f gdigrab -framerate {fps} {videoInput}-draw_mouse 1 -i desktop");

        // Index -1 marks an audio input as absent; otherwise each holds the input's position. With
        // both enabled, system audio is 1 and the microphone is 2.
        int audioIdx = -1, micIdx = -1;

        // Audio via NAudio named pipe
        string? pipeName = null;
        // System audio goes into an outbound, single-instance named pipe, with a GUID in its name
        // so that each recording gets a fresh pipe; ffmpeg opens \\.\pipe\<name> as a file input.
        if (recAudio)
        {
            try
            {
                _loopbackCapture = new WasapiLoopbackCapture();
                pipeName = $"evnevia_scrn_{Guid.NewGuid():N}";
                _audioPipe = new NamedPipeServerStream(
                    pipeName, PipeDirection.Out, 1,
                    PipeTransmissionMode.Byte, PipeOptions.Asynchronous);

                var format = _loopbackCapture.WaveFormat;
                // ffmpeg's raw format, rate and channel flags must describe the loopback's wave
                // format exactly. Any encoding other than 16- or 32-bit PCM, including the
                // extensible tag, is read as 32-bit float.
                string fmtStr = format.Encoding switch
                {
                    WaveFormatEncoding.IeeeFloat => "f32le",
                    WaveFormatEncoding.Pcm when format.BitsPerSample == 16 => "s16le",
                    WaveFormatEncoding.Pcm when format.BitsPerSample == 32 => "s32le",
                    _ => "f32le",
                };

                audioIdx = inputs.Count;
                inputs.Add($"-f {fmtStr} -ar {format.SampleRate} -ac {format.Channels} -i \\\\.\\pipe\\{pipeName}");
            }
            catch
            {
                // If the loopback or pipe setup throws, both are released and the recording goes
                // on without system audio.
                _loopbackCapture?.Dispose(); _loopbackCapture = null;
                _audioPipe?.Dispose();       _audioPipe = null;
                audioIdx = -1;
            }
        }

        // Microphone via dshow
        if (recMic && !string.IsNullOrEmpty(micDevice))
        {
            micIdx = inputs.Count;
            inputs.Add($"-f dshow -i \"audio=" + micDevice + "\"");
        }

        bool hasAudio = audioIdx >= 0 || micIdx >= 0;

        string filterComplex;
        string audioParams;
        // With both sources, amix combines them into one track, and duration=first ends the mix
        // when the system audio input ends.
        if (audioIdx >= 0 && micIdx >= 0)
        {
            filterComplex = $"-filter_complex \"[0:v]{videoFilter}[v];[{audioIdx}:a][{micIdx}:a]amix=inputs=2:duration=first[a]\" -map [v] -map [a]";
            // h264_mf is the Media Foundation H.264 encoder with quality-based rate control; audio
            // is encoded to AAC at 44.1 kHz.
            audioParams   = "-c:v h264_mf -rate_control quality -quality 85 -scenario archive -c:a aac -ar 44100 ";
        }
        else if (hasAudio)
        {
            // A single audio source is mapped directly, without passing through a filter.
            int audioInputIdx = audioIdx >= 0 ? audioIdx : micIdx;
            filterComplex = $"-filter_complex \"[0:v]{videoFilter}[v]\" -map [v] -map {audioInputIdx}:a";
            audioParams   = "-c:v h264_mf -rate_control quality -quality 85 -scenario archive -c:a aac -ar 44100 ";
        }
        else
        {
            // -an writes a video-only file when neither audio source is available.
            filterComplex = $"-filter_complex \"[0:v]{videoFilter}[v]\" -map [v] -an";
            audioParams   = "-c:v h264_mf -rate_control quality -quality 85 -scenario archive ";
        }

        // -y overwrites an existing file without asking, which is needed because ffmpeg has no
        // console here to answer a prompt.
        string args = $"-y {string.Join(" ", inputs)} {filterComplex} {audioParams}\"{_currentFile}\"";

        // Hides this window before capture starts and brings a window-mode target forward; the 450
        // ms pause lets both changes take effect before ffmpeg's first frame.
        Hide();

        if (useWindow && comboWindow.SelectedItem is WindowEntry freshWin)
        {
            ShowWindow(freshWin.Handle, SW_RESTORE);
            SetForegroundWindow(freshWin.Handle);
        }
        await Task.Delay(450);

        // Standard input is redirected so that "q" can be sent to stop, and stderr is redirected
        // so that failures can be reported.
        _ffmpegProcess = new Process
        {
            StartInfo = new ProcessStartInfo
            {
                FileName               = _ffmpegExe,
                Arguments              = args,
                UseShellExecute        = false,
                RedirectStandardInput  = true,
                RedirectStandardError  = true,
                CreateNoWindow         = true,
            }
        };

        string? captureError = null;
        try
        {
            _ffmpegProcess.Start();
            _tray?.ShowBalloonTip(3000, "Screen Recorder", T("recording"), ToolTipIcon.None);

            // The pipe connection is awaited only after ffmpeg starts, because ffmpeg is the
            // client that opens it. If no connection arrives within 5 s, the exception is
            // swallowed and loopback capture is never started.
            if (_audioPipe != null && _loopbackCapture != null)
            {
                try
                {
                    using var cts = new CancellationTokenSource(5000);
                    await _audioPipe.WaitForConnectionAsync(cts.Token);
                    // The handler uses this local copy rather than the field, which the finally
                    // block later sets to null. Writes after the pipe closes throw and are
                    // ignored.
                    var pipe = _audioPipe;
                    // NAudio raises DataAvailable with captured buffers, and each one is written
                    // to the pipe unchanged as the raw PCM ffmpeg expects.
                    _loopbackCapture.DataAvailable += (_, dataArgs) =>
                    {
                        try { pipe.Write(dataArgs.Buffer, 0, dataArgs.BytesRecorded); }
                        catch { }
                    };
                    _loopbackCapture.StartRecording();
                }
                catch { }
            }

            // Starts reading stderr before waiting, so a large amount of ffmpeg output cannot
            // block the process. WaitForExit returns after a "q" stop, a Kill, or ffmpeg failing
            // on its own.
            var stderrTask = _ffmpegProcess.StandardError.ReadToEndAsync();
            await Task.Run(() => _ffmpegProcess.WaitForExit());

            string stderr = await stderrTask;
            if (_ffmpegProcess.ExitCode != 0)
            {
                captureError = T("rec_error");
                // Only the last 600 characters go into the message box; a 2000-character log shows
                // characters 1400 to 1999.
                errorDetail = stderr.Length > 600 ? stderr[^600..] : stderr;
                // Persist full stderr for later diagnosis.
                try
                {
                    string logDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppDataDir);
                    Directory.CreateDirectory(logDir);
                    string logPath = Path.Combine(logDir, "error.log");
                    // error.log is overwritten on each failure, with the time, exit code, full
                    // arguments and complete stderr.
                    File.WriteAllText(logPath, $"{DateTime.Now}\nExit: {_ffmpegProcess.ExitCode}\nArgs: {args}\n\n{stderr}");
                }
                catch { }
            }
        }
        catch (Exception ex) { captureError = ex.Message; }
        finally
        {
            // Runs on every outcome: the process, the loopback capture and the pipe are released,
            // and each step swallows its own exception so the next one still runs.
            _ffmpegProcess?.Dispose(); _ffmpegProcess = null;
            if (_loopbackCapture != null)
            {
                try { _loopbackCapture.StopRecording(); } catch { }
                try { _loopbackCapture.Dispose(); } catch { }
                _loopbackCapture = null;
            }
            if (_audioPipe != null)
            {
                try { _audioPipe.Dispose(); } catch { }
                _audioPipe = null;
            }
        }

        Show();
        WindowState = WindowState.Normal;
        Activate();

        // The detail box appears only after a non-zero exit, because errorDetail is filled only
        // there; a start exception is shown through the status line alone.
        if (captureError != null && errorDetail.Length > 0)
            WinMsgBox.Show(errorDetail, "Screen Recorder — ffmpeg error",
                MessageBoxButton.OK, MessageBoxImage.Warning);

        // Counts as saved only with no error and an output file that exists and is non-empty.
        bool saved = captureError == null && File.Exists(_currentFile) && new FileInfo(_currentFile).Length > 0;
        StopRecordingUI(saved, captureError);
    }

    /// <summary>
    /// While recording, the window is hidden, so this runs after the window is reopened from the
    /// tray. It only stops ffmpeg; BtnStart_Click, still waiting for the exit, then does the
    /// cleanup and UI reset.
    /// </summary>
    private async void BtnStop_Click(object sender, RoutedEventArgs e)
    {
        btnStop.IsEnabled = false;
        var proc = _ffmpegProcess;
        if (proc == null || proc.HasExited) return;
        // "q" is ffmpeg's interactive quit, which lets it finish writing the MP4. If ffmpeg has
        // not exited after 10 s, it is killed.
        try { proc.StandardInput.WriteLine("q"); } catch { }
        await Task.Run(() => { if (!proc.WaitForExit(10_000)) proc.Kill(); });
    }

    /// <summary>
    /// Puts the controls back to idle. A non-null error shows the generic failure status; its text
    /// is not displayed.
    /// </summary>
    private void StopRecordingUI(bool saved, string? error = null)
    {
        _isRecording = false;
        _timer.Stop();
        btnStart.Visibility = Visibility.Visible;
        btnStop.Visibility  = Visibility.Collapsed;
        recDot.Fill         = new SolidColorBrush(Color.FromRgb(107, 114, 128));
        lblRecTime.Text     = "00:00:00";
        if (saved)
        {
            lblRecStatus.Text = T("rec_saved");
            lblRecFile.Text   = Path.GetFileName(_currentFile);
        }
        else
        {
            lblRecStatus.Text = error != null ? T("rec_error") : T("ready");
            lblRecFile.Text   = "";
        }
    }

    /// <summary>
    /// Measures elapsed wall-clock time since _recStart. The hh format shows only the hours part,
    /// so 25 hours reads as 01:00:00.
    /// </summary>
    private void Timer_Tick(object? sender, EventArgs e)
    {
        var el = DateTime.Now - _recStart;
        lblRecTime.Text = el.ToString(@"hh\:mm\:ss");
    }

    /// <summary>
    /// Labels for the window, region and microphone controls; also called at the end of
    /// ApplyLanguage.
    /// </summary>
    private void UpdateProUI()
    {
        rbWindow.Content      = T("window_label");
        rbRegion.Content      = T("region_label");
        chkMic.Content        = T("mic_label");
        btnSelectRegion.Content = T("select_region");
        tbMicDeviceLabel.Text = T("mic_device_label");
    }
    /// <summary>
    /// Re-applies every visible string in the current language and resets the status line to
    /// "ready".
    /// </summary>
    private void ApplyLanguage()
    {
        lblVersion.Text           = $"v{AppVersion}";
        btnStart.Content          = T("start");
        btnStop.Content           = T("stop");
        btnDonate.Content         = T("donate");
        tbSubtitle.Text           = T("subtitle");
        tbCaptureHeader.Text      = T("capture_area");
        rbFullScreen.Content      = T("fullscreen");
        tbMonitorLabel.Text       = T("monitor_lbl");
        tbQualityHeader.Text      = T("quality");
        tbFrameRate.Text          = T("frame_rate");
        tbResolution.Text         = T("resolution");
        resNative.Content         = T("res_native");
        tbAudioHeader.Text        = T("audio");
        chkAudio.Content          = T("rec_audio");
        tbOutputHeader.Text       = T("output_folder");
        lblRecStatus.Text         = T("ready");
        btnSelectRegion.Content   = T("select_region");
        tbMicDeviceLabel.Text     = T("mic_device_label");
        if (_captureRegion.Width > 0)
            lblRegionInfo.Text    = string.Format(T("region_set"), _captureRegion.Width, _captureRegion.Height);
        else
            lblRegionInfo.Text    = T("region_none");
        // If an update banner has a known version, its text is re-rendered in the new language.
        if (_updateVersion is not null)
        {
            lblBannerMsg.Text      = string.Format(T("update_msg"), _updateVersion);
            lblBannerDownload.Text = T("update_download");
        }
        UpdateLangButtons();
        UpdateProUI();
    }

    /// <summary>
    /// Highlights the active language button. The non-active text brush comes from the merged theme
    /// dictionary, so this must run after ApplyTheme has loaded one.
    /// </summary>
    private void UpdateLangButtons()
    {
        var activeBackground = new SolidColorBrush(Color.FromRgb(79, 70, 229));
        var activeForeground = Brushes.White;
        var normalBackground = Brushes.Transparent;
        var normalForeground = (Media.Brush)Application.Current.Resources["ThemeSubtitle"];
        var normalBorder     = new SolidColorBrush(Color.FromArgb(80, 165, 180, 252));
        var thinBorder       = new Thickness(1);

        // This list of buttons and codes is separate from LangCodes and must be kept in step with
        // it.
        foreach (var (btn, code) in new[] { (btnLangSK, "sk"), (btnLangEN, "en"), (btnLangCZ, "cz"), (btnLangDE, "de") })
        {
            bool active = code == _lang;
            btn.Background      = active ? activeBackground : normalBackground;
            btn.Foreground      = active ? activeForeground : normalForeground;
            btn.BorderBrush     = active ? activeBackground : normalBorder;
            btn.BorderThickness = thinBorder;
        }
    }

    /// <summary>
    /// The choice is saved at once and applied to all labels.
    /// </summary>
    private void SetLang(string lang)
    {
        _lang = lang;
        SaveLanguage();
        ApplyLanguage();
    }

    /// <summary>
    /// Each language button carries its code in Tag; a click from a button without a string tag is
    /// ignored.
    /// </summary>
    private void BtnLang_Click(object sender, RoutedEventArgs e)
    {
        if (sender is Button btn && btn.Tag is string code)
            SetLang(code);
    }

    // ── donate ────────────────────────────────────────────────────────────────
    private void BtnDonate_Click(object sender, RoutedEventArgs e)
        => Process.Start(new ProcessStartInfo { FileName = "https://ko-fi.com/examplemaker", UseShellExecute = true });

    private void LblEvneviaLink_Click(object sender, System.Windows.Input.MouseButtonEventArgs e)
        => Process.Start(new ProcessStartInfo { FileName = "https://maker.example", UseShellExecute = true });

    // ── language persistence ──────────────────────────────────────────────────
    private string LoadLanguage()
    {
        try
        {
            if (File.Exists(LangPath))
            {
                string saved = File.ReadAllText(LangPath).Trim();
                if (Array.IndexOf(LangCodes, saved) >= 0) return saved;
            }
        }
        catch { }
        string sys = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName.ToLower();
        if (sys == "de") return "de";
        if (sys == "cs") return "cz";
        if (sys == "en") return "en";
        return "sk";
    }

    /// <summary>
    /// Creates the AppData folder if needed; failures are swallowed, so the language still applies
    /// for this session.
    /// </summary>
    private void SaveLanguage()
    {
        try
        {
            var dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppDataDir);
            Directory.CreateDirectory(dir);
            File.WriteAllText(LangPath, _lang, Encoding.UTF8);
        }
        catch { }
    }

    // ── theme ─────────────────────────────────────────────────────────────────
    private void BtnTheme_Click(object sender, RoutedEventArgs e) { _isDark = !_isDark; ApplyTheme(); SaveSettings(); }

    /// <summary>
    /// Every merged dictionary is cleared before the theme is added, so the theme file must be the
    /// only merged dictionary the app relies on. ThemeIcon and ThemeSubtitle are read from it.
    /// </summary>
    private void ApplyTheme()
    {
        var dict = new ResourceDictionary { Source = new Uri($"Themes/{(_isDark ? "Dark" : "Light")}Theme.xaml", UriKind.Relative) };
        Application.Current.Resources.MergedDictionaries.Clear();
        Application.Current.Resources.MergedDictionaries.Add(dict);
        btnTheme.Content = Application.Current.Resources["ThemeIcon"];
        UpdateLangButtons();
    }

    // ── settings persistence ──────────────────────────────────────────────────
    private string SettingsPath => Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppDataDir, "settings.dat");

    /// <summary>
    /// Reads settings.dat as key=value lines, splitting at the first '=' so that a folder path
    /// containing '=' survives. Unknown keys are ignored, and any exception leaves the defaults.
    /// </summary>
    private void LoadSettings()
    {
        try
        {
            if (!File.Exists(SettingsPath)) return;
            foreach (var line in File.ReadAllLines(SettingsPath))
            {
                var kv = line.Split('=', 2);
                if (kv.Length < 2) continue;
                if (kv[0] == "dark")      _isDark = kv[1] == "1";
                // "outfolder=" with nothing after it sets an empty path, which the constructor
                // then replaces with the Desktop folder.
                if (kv[0] == "outfolder") SetOutFolder(kv[1]);
            }
        }
        catch { }
    }

    /// <summary>
    /// Writes both keys each time, overwriting the file; failures are swallowed.
    /// </summary>
    private void SaveSettings()
    {
        try
        {
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsPath)!);
            File.WriteAllLines(SettingsPath, [
                $"dark={(_isDark ? 1 : 0)}",
                $"outfolder={_outFolderPath}",
            ]);
        }
        catch { }
    }

    // ── tray ──────────────────────────────────────────────────────────────────
    private void InitTray()
    {
        _tray = new NotifyIcon { Text = "Screen Recorder", Visible = true };
        try
        {
            string? exe = Environment.ProcessPath;
            _tray.Icon = (!string.IsNullOrEmpty(exe))
                ? Drawing.Icon.ExtractAssociatedIcon(exe)!
                : Drawing.SystemIcons.Application;
        }
        catch { _tray.Icon = Drawing.SystemIcons.Application; }

        var menu = new ContextMenuStrip();
        // Show and double-click restore the window; Exit is the only menu path that ends the app.
        menu.Items.Add("Show", null, (_, _) => ShowFromTray());
        menu.Items.Add(new ToolStripSeparator());
        menu.Items.Add("Exit", null, (_, _) => ExitApp());
        _tray.ContextMenuStrip = menu;
        _tray.DoubleClick += (_, _) => ShowFromTray();
    }

    private void ShowFromTray()
    {
        // Dispatcher.Invoke makes sure the window calls run on the WPF UI thread.
        Dispatcher.Invoke(() => { Show(); WindowState = WindowState.Normal; Activate(); });
    }

    private void ExitApp()
    {
        // Set first so that Window_Closing, raised during Shutdown, lets the close go through. A
        // running ffmpeg gets "q" and up to 5 s to finish, with this thread blocked meanwhile.
        _exiting = true;
        var proc = _ffmpegProcess;
        if (proc != null && !proc.HasExited)
        {
            try { proc.StandardInput.WriteLine("q"); } catch { }
            proc.WaitForExit(5000);
        }
        // Disposing the tray icon removes it from the notification area before shutdown.
        _tray?.Dispose();
        Dispatcher.Invoke(() => Application.Current.Shutdown());
    }

    // ── cleanup ───────────────────────────────────────────────────────────────
    protected override void OnClosed(EventArgs e)
    {
        _timer.Stop();
        var proc = _ffmpegProcess;
        if (proc != null && !proc.HasExited) { try { proc.Kill(); } catch { } }
        _tray?.Dispose();
        base.OnClosed(e);
    }

    /// <summary>
    /// The close button only hides the window to the tray; settings are saved on both paths.
    /// </summary>
    private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
        if (_exiting)
        {
            SaveSettings();
            return;
        }
        e.Cancel = true;
        Hide();
        SaveSettings();
    }

    // ── update check ─────────────────────────────────────────────────────────
    private static readonly HttpClient _http = new() { Timeout = TimeSpan.FromSeconds(8) };

    /// <summary>
    /// Pulls "version" out of the JSON with a regex and compares it as a System.Version: "1.4.0"
    /// against "1.3.6" shows the banner, while an equal or unparsable value does not. Network
    /// errors and timeouts are ignored.
    /// </summary>
    private async Task CheckForUpdateAsync()
    {
        try
        {
            string json = await _http.GetStringAsync("https://updates.example/version.json");
            var match = Regex.Match(json, "\"version\"\\s*:\\s*\"([^\"]+)\"");
            if (!match.Success) return;
            string latest = match.Groups[1].Value.Trim();
            if (Version.TryParse(latest, out var v) && Version.TryParse(AppVersion, out var cur) && v > cur)
                Dispatcher.Invoke(() => ShowUpdateBanner(latest));
        }
        catch { }
    }

    /// <summary>
    /// Kept so that ApplyLanguage can redraw the banner text in another language.
    /// </summary>
    private string? _updateVersion;
    /// <summary>
    /// Stops the banner being filled in again while it is visible; closing the banner clears this
    /// flag.
    /// </summary>
    private bool _bannerShown;

    /// <summary>
    /// Fills in and shows the banner once; later calls return early until the banner is closed.
    /// </summary>
    private void ShowUpdateBanner(string version)
    {
        if (_bannerShown) return;
        _updateVersion          = version;
        lblBannerMsg.Text       = string.Format(T("update_msg"), version);
        lblBannerDownload.Text  = T("update_download");
        bannerPanel.Visibility  = Visibility.Visible;
        _bannerShown            = true;
    }

    private void HideUpdateBanner()
    {
        bannerPanel.Visibility = Visibility.Collapsed;
        _bannerShown = false;
    }

    /// <summary>
    /// Closing hides the banner and resets its flag; the update check itself runs only once, from
    /// the constructor.
    /// </summary>
    private void BtnBannerClose_Click(object sender, RoutedEventArgs e) => HideUpdateBanner();

    /// <summary>
    /// Opens the download page in the default browser.
    /// </summary>
    private void BannerDownload_Click(object sender, System.Windows.Input.MouseButtonEventArgs e)
        => Process.Start(new ProcessStartInfo { FileName = "https://updates.example", UseShellExecute = true });

    /// <summary>
    /// Win32 imports used for window enumeration, bounds, preview rendering and bringing the target
    /// window forward.
    /// </summary>
    [DllImport("user32.dll")] private static extern bool EnumWindows(EnumWindowsProc fn, IntPtr lp);
    [DllImport("user32.dll")] private static extern bool IsWindowVisible(IntPtr hWnd);
    [DllImport("user32.dll")] private static extern bool IsIconic(IntPtr hWnd);
    [DllImport("user32.dll")] private static extern int  GetWindowText(IntPtr hWnd, StringBuilder sb, int n);
    [DllImport("user32.dll")] private static extern int  GetWindowTextLength(IntPtr hWnd);
    [DllImport("user32.dll")] private static extern IntPtr GetShellWindow();
    [DllImport("user32.dll")] private static extern bool GetWindowRect(IntPtr hWnd, out RECT r);
    [DllImport("user32.dll")] private static extern int  GetWindowLong(IntPtr hWnd, int nIndex);
    [DllImport("user32.dll")] private static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint pid);
    /// <summary>
    /// Returns an HRESULT, where 0 means success; the callers fall back to GetWindowRect on any
    /// other value.
    /// </summary>
    [DllImport("dwmapi.dll")] private static extern int  DwmGetWindowAttribute(IntPtr hWnd, int attr, out RECT pv, int cb);
    [DllImport("gdi32.dll")]  private static extern bool DeleteObject(IntPtr hObj);
    [DllImport("user32.dll")] private static extern bool PrintWindow(IntPtr hWnd, IntPtr hDC, uint nFlags);
    [DllImport("user32.dll")] private static extern bool SetForegroundWindow(IntPtr hWnd);
    [DllImport("user32.dll")] private static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

    private delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lp);
    /// <summary>
    /// Win32 flag values: PrintWindow full-content rendering, the ShowWindow restore command, the
    /// extended-style index, the tool-window style bit and the DWM extended-frame-bounds attribute.
    /// </summary>
    private const uint PW_RENDERFULLCONTENT = 2;
    private const int SW_RESTORE = 9;
    private const int GWL_EXSTYLE = -20;
    private const int WS_EX_TOOLWINDOW = 0x00000080;
    private const int DWMWA_EXTENDED_FRAME_BOUNDS = 9;
    /// <summary>
    /// Field order and types must match the Win32 RECT layout, because the struct is filled
    /// directly by GetWindowRect and DwmGetWindowAttribute.
    /// </summary>
    private struct RECT { public int Left, Top, Right, Bottom; }
}
