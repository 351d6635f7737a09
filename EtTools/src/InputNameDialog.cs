/*
 * Builds a small fixed-size dialog in code, with a text box and OK and Cancel buttons that close
 * it with their DialogResult; after ShowDialog the caller reads the typed name from NewName.
 */
using System.Windows.Forms;

namespace GeoCore.Tools
{
    /// <summary>Asks for a name (new folder, new file geodatabase); the caller sets Text.</summary>
    public class InputNameDialog : Form
    {
        private readonly TextBox tbName = new TextBox();

        public InputNameDialog()
        {
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new System.Drawing.Point(136, 40), Size = new System.Drawing.Size(75, 23) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(217, 40), Size = new System.Drawing.Size(75, 23) };
            tbName.Location = new System.Drawing.Point(12, 12);
            tbName.Size = new System.Drawing.Size(280, 21);
            Controls.AddRange(new Control[] { tbName, ok, cancel });
            // Enter presses OK and Escape presses Cancel, so the keyboard closes the dialog with
            // the matching result.
            AcceptButton = ok;
            CancelButton = cancel;
            ClientSize = new System.Drawing.Size(304, 75);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>
        /// Trims surrounding spaces, so input of only whitespace gives an empty string, which the
        /// caller has to check.
        /// </summary>
        public string NewName { get { return tbName.Text.Trim(); } }
    }
}
