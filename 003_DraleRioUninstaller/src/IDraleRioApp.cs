using System;

namespace DraleRio.Uninstaller
{
    /// <summary>
    /// Operations one installed application exposes to the uninstaller.
    /// </summary>
    public interface IDraleRioApp
    {
        /// <summary>
        /// Detects if the app is installed for any user.
        /// </summary>
        /// <returns>true if installed.</returns>
        Boolean CheckInstalled();

        /// <summary>
        /// Returns true if installed for any user
        /// </summary>
        Boolean IsInstalled { get; }

        /// <summary>
        /// Uninstalls current app.
        /// </summary>
        void Uninstall();
    }
}
