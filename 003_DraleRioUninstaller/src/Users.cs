using System;

namespace DraleRio.Uninstaller
{
    /// <summary>
    /// Facts about the machine's user accounts.
    /// </summary>
    public static class Users
    {
        /// <summary>
        /// Gets the profile folder of a user from the machine's profile list.
        /// </summary>
        /// <param name="userSid">User SID.</param>
        /// <returns>The folder, or null when the user has no profile here.</returns>
        public static String GetUserProfilePath(string userSid)
        {
            return RegistryService.GetValueByUser(@"SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\" + userSid, "ProfileImagePath", true);
        }
    }
}
