// Stands in, for runs under Mono only, for System.Windows.Forms.Integration.ElementHost (WPF content
// in a WinForms form; WPF does not run under Mono): a plain Control that keeps its Child and shows
// nothing of it. Size, docking and visibility are the Control's own, so the form's layout stays.
namespace System.Windows.Forms.Integration
{
    public class ElementHost : Control
    {
        public System.Windows.UIElement Child { get; set; }
    }
}
