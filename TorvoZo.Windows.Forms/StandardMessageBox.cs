using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
    /// <summary>The icon of a standard message box; the values are MessageBoxIcon's.</summary>
    public enum StandardMessageBoxIcon
    {
        Information = MessageBoxIcon.Information,
    }

    /// <summary>The buttons of a standard message box; the values are MessageBoxButtons'.</summary>
    public enum StandardMessageBoxButtons
    {
        OK = MessageBoxButtons.OK,
    }

    /// <summary>What a standard message box shows: owner, caption, text, icon, buttons and the default one.</summary>
    public class StandardMessageBoxParameter
    {
        public IWin32Window Owner { get; set; }
        public string Caption { get; set; }
        public string Text { get; set; }
        public StandardMessageBoxIcon StandardMessageBoxIcon { get; set; }
        public StandardMessageBoxButtons StandardMessageBoxButtons { get; set; }
        public StandardMessageBoxButtons StandardDefaultButton { get; set; }
    }

    /// <summary>The application's message box.</summary>
    public static class StandardMessageBox
    {
        /// <summary>Shows the message box that the parameter describes and gives the button chosen.</summary>
        public static DialogResult Show(StandardMessageBoxParameter parameter)
        {
            return MessageBox.Show(parameter.Owner, parameter.Text, parameter.Caption ?? string.Empty,
                (MessageBoxButtons)parameter.StandardMessageBoxButtons, (MessageBoxIcon)parameter.StandardMessageBoxIcon,
                MessageBoxDefaultButton.Button1);
        }
    }
}
