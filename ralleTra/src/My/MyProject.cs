// ralleTra's My.MyProject, which ETLogs.cs calls as My.MyProject.Computer (VB's My.Computer in this converted
// VB project): the Microsoft.VisualBasic computer object, for its FileSystem.
namespace ralleTra.My
{
    internal static class MyProject
    {
        private static readonly global::Microsoft.VisualBasic.Devices.Computer computer =
            new global::Microsoft.VisualBasic.Devices.Computer();

        internal static global::Microsoft.VisualBasic.Devices.Computer Computer
        {
            get { return computer; }
        }
    }
}
