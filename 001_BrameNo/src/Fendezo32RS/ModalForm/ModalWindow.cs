using System.Windows.Forms;

namespace Fendezo32RS.ModalForm
{
    /// <summary>
    /// A dialog window that holds one control, sized to it, and closes when the control asks
    /// through CloseWindow.
    /// </summary>
    public class ModalWindow : Form
    {
        public ModalWindow(string title, Control control, Events.CloseWindow closeWindow)
        {
            Text = title;
            ClientSize = control.Size;
            MinimumSize = Size;
            control.Dock = DockStyle.Fill;
            Controls.Add(control);
            StartPosition = FormStartPosition.CenterParent;
            closeWindow.CloseWindowH += (sender, e) => Close();
        }
    }
}
