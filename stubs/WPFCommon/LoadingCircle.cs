// Stands in, for runs under Mono only, for WPFCommon.LoadingCircle (the turning busy sign, a WPF
// UserControl; WPF does not run under Mono): an element without a picture. Its host (the ElementHost
// stand-in) is shown and hidden as the screen asks, and shows nothing.
namespace WPFCommon
{
    public class LoadingCircle : System.Windows.UIElement
    {
    }
}
