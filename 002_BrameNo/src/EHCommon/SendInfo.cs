using BrameNo.EHCommon.EventArgs;

namespace BrameNo.EHCommon
{
    /// <summary>
    /// Passes the progress texts of a mail send to whoever shows them.
    /// </summary>
    public class SendInfo
    {
        public delegate void SendInfoHandler(object sender, SendInfoEventArgs e);

        public event SendInfoHandler SendInfoH;

        public void SendText(string text)
        {
            if (SendInfoH != null) SendInfoH(this, new SendInfoEventArgs(text));
        }
    }
}
