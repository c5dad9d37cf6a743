/*
 * Deletes one registry key under HKEY_LOCAL_MACHINE, then exits.
 */
using Microsoft.Win32;

namespace DeleteFloormapRegistry
{
    class Program
    {
        static void Main(string[] args)
        {
            // Throws if the key is missing or still has subkeys.
            Registry.LocalMachine.DeleteSubKey(@"SOFTWARE\Milabex\Floormap");
        }
    }
}
