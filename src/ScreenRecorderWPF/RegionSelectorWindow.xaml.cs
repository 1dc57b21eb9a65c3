using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Drawing = System.Drawing;

namespace ScreenRecorderWPF;

/// <summary>
/// Overlay over all screens: a drag draws the area, releasing the mouse accepts it, ESC cancels.
/// SelectedRegion is in screen pixels of the virtual desktop, as gdigrab's offsets take them.
/// </summary>
public partial class RegionSelectorWindow : Window
{
    public Drawing.Rectangle SelectedRegion { get; private set; }

    private Point _start;
    private bool _dragging;

    public RegionSelectorWindow()
    {
        InitializeComponent();
        Left   = SystemParameters.VirtualScreenLeft;
        Top    = SystemParameters.VirtualScreenTop;
        Width  = SystemParameters.VirtualScreenWidth;
        Height = SystemParameters.VirtualScreenHeight;
    }

    private void Window_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
    {
        _start    = e.GetPosition(this);
        _dragging = true;
        CaptureMouse();
        UpdateSelection(_start);
        selectionRect.Visibility = Visibility.Visible;
    }

    private void Window_MouseMove(object sender, MouseEventArgs e)
    {
        if (_dragging) UpdateSelection(e.GetPosition(this));
    }

    private void Window_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
        if (!_dragging) return;
        _dragging = false;
        ReleaseMouseCapture();
        // PointToScreen answers in device pixels, so DPI scaling is taken into account.
        Point a = PointToScreen(_start);
        Point b = PointToScreen(e.GetPosition(this));
        SelectedRegion = Drawing.Rectangle.FromLTRB(
            (int)Math.Round(Math.Min(a.X, b.X)), (int)Math.Round(Math.Min(a.Y, b.Y)),
            (int)Math.Round(Math.Max(a.X, b.X)), (int)Math.Round(Math.Max(a.Y, b.Y)));
        DialogResult = true;
    }

    private void Window_KeyDown(object sender, KeyEventArgs e)
    {
        if (e.Key == Key.Escape) DialogResult = false;
    }

    private void UpdateSelection(Point p)
    {
        Canvas.SetLeft(selectionRect, Math.Min(_start.X, p.X));
        Canvas.SetTop(selectionRect, Math.Min(_start.Y, p.Y));
        selectionRect.Width  = Math.Abs(p.X - _start.X);
        selectionRect.Height = Math.Abs(p.Y - _start.Y);
    }
}
