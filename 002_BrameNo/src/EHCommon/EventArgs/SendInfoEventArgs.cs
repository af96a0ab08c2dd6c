namespace BrameNo.EHCommon.EventArgs
{
    public class SendInfoEventArgs : System.EventArgs
    {
        public SendInfoEventArgs(string text)
        {
            Text = text;
        }

        public string Text { get; private set; }
    }
}
