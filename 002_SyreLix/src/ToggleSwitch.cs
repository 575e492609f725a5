/*
 * Label that works as a two-state switch. Checked picks which text and which image are shown.
 * Setting the state or either text redraws through ShowState, and a click flips Checked, which
 * raises CheckedChanged.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SyreLix
{
    /// <summary>
    /// A two-state switch: shows the image and text of its state, and a click flips it.
    /// </summary>
    public class ToggleSwitch : Label
    {
        private bool mChecked;
        private string mCheckedText = "";
        private string mUnCheckedText = "";

        public ToggleSwitch()
        {
            ImageAlign = ContentAlignment.TopCenter;
            TextAlign = ContentAlignment.BottomCenter;
        }

        public event EventHandler CheckedChanged;

        public bool Checked
        {
            get { return mChecked; }
            set
            {
                // Setting the value it already has returns here, so neither the redraw nor
                // CheckedChanged happens unless the state really changes.
                if (mChecked == value)
                    return;
                mChecked = value;
                ShowState();
                // Raised after ShowState, so handlers already see the new text and image.
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public string CheckedText
        {
            get { return mCheckedText; }
            set { mCheckedText = value; ShowState(); }
        }

        public string UnCheckedText
        {
            get { return mUnCheckedText; }
            set { mUnCheckedText = value; ShowState(); }
        }

        /// <summary>
        /// Changing any of these four properties does not redraw; the image only changes at the
        /// next ShowState call.
        /// </summary>
        public int CheckedImageIndex { get; set; } = -1;
        public int UnCheckedImageIndex { get; set; } = -1;
        public string CheckedImageKey { get; set; } = "";
        public string UnCheckedImageKey { get; set; } = "";

        /// <summary>Shows each state with the other state's image.</summary>
        public bool InvertState { get; set; }

        private void ShowState()
        {
            Text = mChecked ? mCheckedText : mUnCheckedText;
            // This is an exclusive-or of state and InvertState. For example, mChecked true with
            // InvertState true gives false, so the unchecked image is shown.
            var checkedImage = mChecked != InvertState;
            var key = checkedImage ? CheckedImageKey : UnCheckedImageKey;
            // A non-empty key wins over the index for the chosen state.
            if (!string.IsNullOrEmpty(key))
                ImageKey = key;
            else
                ImageIndex = checkedImage ? CheckedImageIndex : UnCheckedImageIndex;
        }

        protected override void OnClick(EventArgs e)
        {
            // The state flips before base.OnClick, so Click handlers already see the new value.
            Checked = !Checked;
            base.OnClick(e);
        }
    }
}
