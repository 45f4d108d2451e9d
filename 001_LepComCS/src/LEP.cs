/*
 * Exposes native LepCom.Dll functions to managed code through P/Invoke, exchanging text in
 * caller-owned StringBuilder buffers whose length or size is passed separately.
 */
using System.Text;
using System.Runtime.InteropServices;

public class LEP {
    [DllImport("LepCom.Dll")]
    public static extern double LepComGetDLLVersion();

    [DllImport("LepCom.Dll")]
    public static extern int LepComShowSetup();

    [DllImport("LepCom.Dll")]
    public static extern void LepComDumpRx();

    [DllImport("LepCom.Dll")]
    public static extern int LepComOpen();

    [DllImport("LepCom.Dll")]
    public static extern int LepComClose();

    [DllImport("LepCom.Dll")]
    public static extern int LepComWrite(StringBuilder str, uint len);

    [DllImport("LepCom.Dll")]
    public static extern int LepComRead(StringBuilder buffer, uint size);

    /// <summary>
    /// The demo passes 2000 here and uses the return value as the byte count for the next read.
    /// </summary>
    [DllImport("LepCom.Dll")]
    public static extern int LepComWait4LF(uint TimeOut);

}
