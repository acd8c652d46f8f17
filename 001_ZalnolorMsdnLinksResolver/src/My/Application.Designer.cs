namespace Zalnolor.MsdnLinksResolver.My
{
    class MyApplication : Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase
    {
        [System.Diagnostics.DebuggerNonUserCode()]
        public MyApplication() : base()
        {
        }
    }
    class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {
        [System.Diagnostics.DebuggerHidden()]
        public MyComputer() : base()
        {
        }
    }
}
