/*
 * Wraps an OK and a Cancel button in one control. Each button's Click handler raises the single
 * OnButtonClick event with the matching Buttons value, so a host subscribes once and tells the
 * buttons apart by that argument.
 */
namespace Tits
{
    /// <summary>
    /// OKCancelControl
    /// </summary>
    public partial class OKCancel : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// This value is passed to OnButtonClick to say which button was pressed.
        /// </summary>
        public enum Buttons
        {
            OK,
            CANCEL,
        };
        public delegate void OKCancelDelegate(Buttons sender);
        public event OKCancelDelegate OnButtonClick;

        /// <summary>
        /// OKCancelControl
        /// </summary>
        public OKCancel()
        {
            // Creates both buttons and wires their Click events to the handlers below; without
            // this call neither handler runs.
            this.InitializeComponent();
        }

        /// <summary>
        /// OKCancel OK ボタン押下イベント
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // With no subscriber the event is null and invoking it would throw
            // NullReferenceException, so the click is ignored instead.
            if (OnButtonClick != null)
            {
                this.OnButtonClick(Buttons.OK);
            }
        }

        /// <summary>
        /// OKCancel Cancel ボタン押下イベント
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // Same check as the OK handler, but reports CANCEL.
            if (OnButtonClick != null)
            {
                this.OnButtonClick(Buttons.CANCEL);
            }
        }
    }
}
