/*
 * Declares the WPF application class, adding nothing beyond an empty constructor.
 */
using System.Windows;

namespace ScreenRecorderWPF;

public partial class App : Application
{
    public App()
    {
    }
}
