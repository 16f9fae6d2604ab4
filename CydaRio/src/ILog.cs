namespace CydaRio
{
    public interface ILog
    {
        enum MessageType
        {
            Info = 0,
            Log = 1,
            Information = 2,
            // Exclamation and every type after it are warnings and errors.
            Exclamation = 9,
            Warning = 10,
            CommError = 15,
            errorComm = 16,
            ErrorMsg = 20,
            Error = 21,
            Error2 = 22,
            Error110_WrongDataFromThrottleScript = 23,
            Error130_WrongDataFromDevice = 24,
            Except = 25,
            CriticalError = 30,
            ErrorCritical = 31
        }

        void Send(string Message, ILog.MessageType MsgType);
        void SendProgress(string Message, int Percentage);
    }
}
