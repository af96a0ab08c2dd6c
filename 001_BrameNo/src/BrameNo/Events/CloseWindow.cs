namespace Fendezo32RS.Events
{
    /// <summary>
    /// Lets a control ask the window that holds it to close.
    /// </summary>
    public class CloseWindow
    {
        public delegate void CloseWindowHandler(object sender, System.EventArgs e);

        public event CloseWindowHandler CloseWindowH;

        public void Close()
        {
            if (CloseWindowH != null) CloseWindowH(this, System.EventArgs.Empty);
        }
    }
}
