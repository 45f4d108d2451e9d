/*
 * Sends a "ver" command to the LEP device and prints the reply by showing setup, opening the
 * device, writing the command, waiting for a line feed, reading and closing.
 */
using System;
using System.Text;

namespace LepComCS
{
    class LepComDemo
    {
        static void Main(string[] args)
        {
            StringBuilder s;
            int numBytes;
            int count;

            // One 1024-char buffer holds both the command and the reply.
            s = new StringBuilder(1024);
            Console.WriteLine("LepCom DLL Simple C# example.");

            //Set Device
            LEP.LepComShowSetup();

            count = LEP.LepComOpen();
            // Any open result of zero or less skips all device I/O.
            if (count > 0)
            {
                // Write command to LEP device
                s.Insert(0, "ver\r");
                // The wait result is then the read size.
                LEP.LepComWrite(s, (uint)s.Length);

                // Wait for LF
                numBytes = LEP.LepComWait4LF(2000);

                // Read Returned data
                LEP.LepComRead(s, (uint)numBytes);

                // Print returned data to console
                Console.WriteLine(s);

                //Close device
                LEP.LepComClose();
            }
            else
                Console.WriteLine("Unable to open LEP device.");

            Console.WriteLine("Press Enter to Continue");
            Console.Read();
        }
    }
}
