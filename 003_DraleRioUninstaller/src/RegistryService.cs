using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;

namespace DraleRio.Uninstaller
{
    /// <summary>
    /// Static helper that loads other users' hives under HKEY_USERS, tracks which ones this process
    /// loaded so they can be unloaded later, and reads or deletes keys per machine, per current
    /// user or per SID.
    /// </summary>
    public static class RegistryService
    {
        /// <summary>
        /// Values are the predefined root handles used by the advapi32 calls below, passed as uint.
        /// </summary>
        public enum HKEY : uint
        {
            LOCAL_MACHINE = 0x80000002,
            USERS = 0x80000003,
        }

        [DllImport("advapi32.dll", EntryPoint = "RegLoadKey", SetLastError = true)]
        private static extern int RegLoadKey(uint hKey, string subKey, string filePath);

        [DllImport("advapi32.dll", EntryPoint = "RegUnLoadKey", SetLastError = true)]
        private static extern int RegUnLoadKey(uint hKey, string subKey);

        /// <summary>
        /// Holds SIDs for which at least one hive was loaded here; RegUnloadAll walks this list, so
        /// a SID missing from it is never unloaded by that method.
        /// </summary>
        private static List<string> _loadedUsersKeys = new List<string>();

        /// <summary>
        /// Holds each hive, HKU\{sid} or HKU\{sid}_Classes, that was loaded here; RegUnLoadKey
        /// unloads only these.
        /// </summary>
        private static List<string> _loadedHives = new List<string>();

        /// <summary>
        /// Loads HKU/{usersid} hive and HKU/{usersid}_Classes if it's not already loaded.
        /// </summary>
        /// <param name="userSid">User SID.</param>
        public static bool RegLoadKey(string userSid)
        {
            // Stays false when both hives were already loaded, so callers cannot tell "already
            // present" from "failed".
            bool loaded = false;

            try
            {
                String sidKeyPath = Users.GetUserProfilePath(userSid);

                if (String.IsNullOrEmpty(sidKeyPath))
                {
                    // An empty or null profile path returns false before any hive is touched.
                    return loaded; // user not logged
                }

                // Starts at 0 so the classes hive is still tried when the main hive was already
                // loaded and no load call was made.
                int res = 0;

                // The hive is loaded only when HKU\{sid} cannot be opened; an already loaded hive,
                // such as a logged-on user's, is left alone and not recorded.
                using (RegistryKey sidKey = Registry.Users.OpenSubKey(userSid))
                {
                    if (sidKey == null)
                    {
                        String path = Path.Combine(sidKeyPath, "NTUSER.DAT");
                        // RegLoadKey returns a Win32 error code directly rather than through
                        // GetLastError, hence Win32Exception(res).
                        res = RegLoadKey((uint)HKEY.USERS, userSid, path);

                        if (res == 0)
                        {
                            loaded = true;
                            _loadedHives.Add(userSid);
                        }
                        else
                        {
                            Logger.Log("Error loading regystry hive for {0} user: {1}.", userSid, new Win32Exception(res).Message);
                        }
                    }
                }

                using (RegistryKey sidClassesKey = Registry.Users.OpenSubKey(userSid + "_Classes"))
                {
                    // Skipped when the main hive failed to load, because res is then non-zero.
                    if (res == 0 && sidClassesKey == null)
                    {
                        // Example: a profile path of C:\Users\A gives
                        // C:\Users\A\AppData\Local\Microsoft\Windows\UsrClass.dat.
                        String path = Path.Combine(sidKeyPath, @"AppData\Local\Microsoft\Windows", "UsrClass.dat");
                        res = RegLoadKey((uint)HKEY.USERS, userSid + "_Classes", path);

                        if (res == 0)
                        {
                            loaded = true;
                            _loadedHives.Add(userSid + "_Classes");
                        }
                        else
                        {
                            Logger.Log("Error loading classes regystry hive for {0} user: {1}.", userSid, new Win32Exception(res).Message);
                        }
                    }
                }

                // A SID is recorded if either hive was loaded here; loading the same SID again can
                // add a duplicate entry.
                if (loaded)
                {
                    _loadedUsersKeys.Add(userSid);
                }
            }
            catch (Exception ex)
            {
                // non-admin may get an exception
                Logger.Log("Error loading regystry keys for {0} user.", userSid);
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
                return loaded;
            }

            return loaded;
        }

        /// <summary>
        /// Loads registry keys for all users listed.
        /// </summary>
        /// <param name="users">List of users SID</param>
        public static void RegLoadAll(IEnumerable<string> users)
        {
            // Failures are logged inside RegLoadKey and do not stop the loop.
            foreach (String userSid in users)
            {
                RegLoadKey(userSid);
            }
        }


        /// <summary>
        /// Unloads HKU/{usersid} and HKU/{usersid}_Classes hives if previously loaded by <c>RegLoadKey</c>
        /// </summary>
        /// <param name="userSid">User SID.</param>
        public static void RegUnLoadKey(string userSid)
        {
            try
            {
                // Unloads the HKU\{sid} hive only if this class loaded it.
                using (RegistryKey sidKey = Registry.Users.OpenSubKey(userSid))
                {
                    if (sidKey != null && _loadedHives.Remove(userSid))
                    {
                        // The handle is closed before unloading, since an open key inside the hive
                        // would make the unload fail.
                        sidKey.Close();
                        int res = RegUnLoadKey((uint)HKEY.USERS, userSid);
                        if (res != 0)
                        {
                            Logger.Log("Error unloading regystry hive for {0} user: {1}.", userSid, new Win32Exception(res).Message);
                        }
                    }
                }

                using (RegistryKey sidClassesKey = Registry.Users.OpenSubKey(userSid + "_Classes"))
                {
                    if (sidClassesKey != null && _loadedHives.Remove(userSid + "_Classes"))
                    {
                        sidClassesKey.Close();
                        int res = RegUnLoadKey((uint)HKEY.USERS, userSid + "_Classes");
                        if (res != 0)
                        {
                            Logger.Log("Error unloading classes regystry hive for {0} user: {1}.", userSid, new Win32Exception(res).Message);
                        }
                    }
                }

                // Removes only the first matching entry; the SID is removed even when an unload
                // call failed.
                _loadedUsersKeys.Remove(userSid);
            }
            catch (Exception ex)
            {
                // non-admin may get an exception
                Logger.Log("Error unloading regystry keys for {0} user.", userSid);
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
            }
        }

        /// <summary>
        /// Unloads all the registry hives that may have been previously loaded by calling <c>RegLoadKey</c>.
        /// Method also can be called to unload all the keys that may have not been unloaded by calling <c>RegUnLoadKey</c> method.
        /// </summary>
        public static void RegUnloadAll()
        {
            // Iterates over a copy because RegUnLoadKey removes entries from _loadedUsersKeys
            // during the loop.
            var loadedUsersKeysCopy = new List<string>(_loadedUsersKeys);
            foreach (string userSid in loadedUsersKeysCopy)
            {
                RegUnLoadKey(userSid);
            }
        }

        /// <summary>
        /// Gets writable or read-only RegistryKey pointing to base key per user or machine wide.
        /// All the subkeys should be disposed (closed) when no longer used.
        /// </summary>
        /// <param name="writable"> true if you need to modify values in that registry key</param>
        /// <param name="perMachine">true to use HKEY_LOCAL_MACHINE hive, false to use HKEY_CURRENT_USER hive or HKEY_USERS/{usersid} if used with userSid</param>
        /// <param name="userSid">User SID.</param>
        /// <returns>Returns null in case of error.</returns>
        public static RegistryKey GetBaseKeyByUser(bool writable, bool perMachine, string userSid = null)
        {
            try
            {
                if (perMachine)
                {
                    // The writable flag is not used for root keys; only the SID branch opens a
                    // subkey with it.
                    return RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32);
                }
                else
                {
                    if (userSid == null)
                    {
                        return RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry32);
                    }
                    else
                    {
                        // Returns null when the hive for that SID is not loaded; the HKEY_USERS
                        // root key opened here is not disposed.
                        return RegistryKey.OpenBaseKey(RegistryHive.Users, RegistryView.Registry32).OpenSubKey(userSid, writable);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Gets writable or read-only RegistryKey pointing to HKCU/Software/Classes or HKEY_USERS/{usersid}_Classes key hive (or for all users).
        /// All the subkeys should be disposed (closed) when no longer used.
        /// </summary>
        /// <param name="writable"> true if you need to modify values in that registry key</param>
        /// <param name="perMachine">true to use HKEY_LOCAL_MACHINE\Software\Classes hive, false to use HKEY_CURRENT_USER\Software\Classes hive or HKEY_USERS/{usersid}_Classes if used with userSid</param>
        /// <param name="userSid">User SID (HKEY_USERS/{usersid}_Classes).</param>
        /// <returns>Returns null in case of error.</returns>
        public static RegistryKey GetClassesKeyByUser(bool writable, bool perMachine, string userSid = null)
        {
            try
            {
                if (perMachine)
                {
                    // All branches use the 32-bit registry view, so on 64-bit Windows redirected
                    // keys are reached rather than the native 64-bit ones.
                    return RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32).OpenSubKey(@"Software\Classes", writable);
                }
                else
                {
                    if (userSid == null)
                    {
                        return RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry32).OpenSubKey(@"Software\Classes", writable);
                    }
                    else
                    {
                        // Needs HKU\{sid}_Classes to be loaded, for example by RegLoadKey, or null
                        // is returned.
                        return RegistryKey.OpenBaseKey(RegistryHive.Users, RegistryView.Registry32).OpenSubKey(userSid + "_Classes", writable);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Reads string value from specified key path / per-machine or per-user and/or for specific user
        /// </summary>
        /// <param name="keyName">Path to registry key.</param>
        /// <param name="valueName">The value name. This parameter can be null or the empty string ("").</param>
        /// <param name="perMachine"> true to use HKEY_LOCAL_MACHINE, false to use HKEY_CURRENT_USER or HKEY_USERS/{usersid} if used with userSid</param>
        /// <param name="userSid">User SID</param>
        /// <param name="options">Optional options for RegistryRey.GetValue().</param>
        public static string GetValueByUser(string keyName, string valueName, bool perMachine, string userSid = null, RegistryValueOptions options = RegistryValueOptions.None)
        {
            try
            {
                using (RegistryKey baseKey = GetBaseKeyByUser(false, perMachine, userSid))
                {
                    // Null here means opening the base key failed or the user's hive is not
                    // loaded.
                    if (baseKey == null) return null;

                    using (RegistryKey registryKey = baseKey.OpenSubKey(keyName))
                    {
                        if (registryKey != null)
                        {
                            // A value that exists but is not a string makes this cast throw; the
                            // catch below logs it and null is returned.
                            return (string)registryKey.GetValue(valueName, null, options);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
            }
            return null;
        }

        /// <summary>
        /// Removes subkey from specified key path in user classes or machine classes root key.
        /// </summary>
        /// <param name="keyName">Path to registry key.</param>
        /// <param name="perMachine"> true to use HKEY_LOCAL_MACHINE\Software\Classes, false to use HKEY_CURRENT_USER\Software\Classes or HKEY_USERS/{usersid}_Classes if used with userSid</param>
        /// <param name="userSid">User SID.</param>
        public static void RemoveClassesSubkeyByUser(string keyName, bool perMachine, string userSid = null)
        {
            try
            {
                using (RegistryKey baseKey = GetClassesKeyByUser(true, perMachine, userSid))
                {
                    if (baseKey != null)
                    {
                        // The subkey is opened first only to check that it exists, so
                        // DeleteSubKeyTree is not called on a missing key.
                        using (RegistryKey registryKey = baseKey.OpenSubKey(keyName))
                        {
                            if (registryKey != null)
                            {
                                Logger.Log("Delete classes subkey '{0}' for {1}.", keyName, perMachine ? "all users" : userSid ?? "current user");
                                // Deletes the key and all of its children; it is called while the
                                // read handle is still open.
                                baseKey.DeleteSubKeyTree(keyName);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Log("Exception: {0}{1}Stack Trace: {2}", ex.Message, Environment.NewLine, ex.StackTrace);
            }
        }
    }
}
