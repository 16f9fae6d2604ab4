namespace CydaRio
{
    public interface ILog
    {
        enum MessageType
        {
            Info = 0,
            Warning = 10,
            ErrorMsg = 20,
            CriticalError = 30
        }

        void Send(string Message, ILog.MessageType MsgType);
        void SendProgress(string Message, int Percentage);
    }
}
