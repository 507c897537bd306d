using System;

namespace DraleRio.Uninstaller.Example
{
    /// <summary>
    /// Cleans one user's registry as an uninstaller would: loads the user's hives, reads a value,
    /// removes a classes subkey and unloads what it loaded.
    /// Arguments: user SID, key path, value name, classes subkey.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 4)
            {
                Console.WriteLine("Usage: DraleRio.Uninstaller.Example.exe SID KEY VALUENAME CLASSESSUBKEY");
                return 1;
            }
            string userSid = args[0];

            Console.WriteLine("RegLoadKey: {0}", RegistryService.RegLoadKey(userSid));
            Console.WriteLine("GetValueByUser: {0}", RegistryService.GetValueByUser(args[1], args[2], false, userSid) ?? "(null)");
            RegistryService.RemoveClassesSubkeyByUser(args[3], false, userSid);
            Console.WriteLine("RemoveClassesSubkeyByUser: done");
            RegistryService.RegUnloadAll();
            Console.WriteLine("RegUnloadAll: done");
            return 0;
        }
    }
}
