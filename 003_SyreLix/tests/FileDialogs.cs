using System.Linq;
using System.Windows.Forms;

namespace SyreLix.Tests
{
    public static class FileDialogs
    {
        /// <summary>
        /// Answers the next file dialog (Mono's) with the file name, as a person types it and
        /// clicks Save, from inside the dialog's modal loop.
        /// </summary>
        public static void Answer(string fileName)
        {
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                var dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "DialogForm");
                if (dialog == null)
                    return;
                timer.Dispose();
                foreach (var name in dialog.Controls.OfType<ComboBox>().Where(c => c.DropDownStyle == ComboBoxStyle.DropDown))
                    name.Text = fileName;
                dialog.Controls.OfType<Button>().First(b => b.Text == "Save").PerformClick();
            };
            timer.Start();
        }
    }
}
