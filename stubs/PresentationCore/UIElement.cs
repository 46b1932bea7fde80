// Stands in, for runs under Mono only, for System.Windows.UIElement of WPF's PresentationCore (not in
// Mono): the type of ElementHost.Child. It draws nothing; WinForms screens that host a WPF element
// through an ElementHost open with an empty host.
namespace System.Windows
{
    public class UIElement
    {
    }
}
