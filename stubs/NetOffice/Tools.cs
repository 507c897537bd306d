// Stand-in for NetOffice (no package registry serves it): the attributes, enums and COM add-in
// base class that the add-in uses, written from its callers. The host program in stubs/PowerPoint
// calls the add-in through this base as PowerPoint calls a COM add-in.
using Microsoft.Win32;
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using NetOffice.Tools;

namespace NetOffice.Tools
{
    public enum RegistrySaveLocation { LocalMachine, CurrentUser }

    public enum ext_DisconnectMode { ext_dm_HostShutdown, ext_dm_UserClosed }

    /// <summary>The host call that an exception came out of.</summary>
    public enum ErrorMethodKind { OnConnection, OnStartupComplete, OnDisconnection, GetCustomUI }

    public enum RegisterErrorMethodKind { Register }

    /// <summary>The add-in's name, description and Office LoadBehavior.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class COMAddinAttribute : Attribute
    {
        public COMAddinAttribute(string name, string description, int loadBehavior)
        {
            Name = name;
            Description = description;
            LoadBehavior = loadBehavior;
        }

        public string Name { get; private set; }
        public string Description { get; private set; }
        public int LoadBehavior { get; private set; }
    }

    /// <summary>The name of the embedded resource that holds the ribbon XML.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class CustomUIAttribute : Attribute
    {
        public CustomUIAttribute(string value) { Value = value; }
        public string Value { get; private set; }
    }

    /// <summary>The hive that registration writes the add-in's key to.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public sealed class RegistryLocationAttribute : Attribute
    {
        public RegistryLocationAttribute(RegistrySaveLocation value) { Value = value; }
        public RegistrySaveLocation Value { get; private set; }
    }

    /// <summary>Marks the shared method that gets exceptions out of registration.</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class RegisterErrorHandlerAttribute : Attribute
    {
    }
}

namespace NetOffice.PowerPointApi.Tools
{
    public delegate void OnStartupCompleteEventHandler(ref Array custom);

    public delegate void OnDisconnectionEventHandler(ext_DisconnectMode RemoveMode, ref Array custom);

    /// <summary>
    /// Base of a PowerPoint COM add-in. The host connects it, tells it that startup is complete,
    /// asks for its ribbon and disconnects it; an exception out of any of these goes to OnError.
    /// </summary>
    public abstract class COMAddin
    {
        /// <summary>The application that the add-in was connected to.</summary>
        public Application Application { get; private set; }

        public event OnStartupCompleteEventHandler OnStartupComplete;

        public event OnDisconnectionEventHandler OnDisconnection;

        protected virtual void OnError(ErrorMethodKind methodKind, Exception exception)
        {
        }

        private T Call<T>(ErrorMethodKind methodKind, Func<T> call)
        {
            try
            {
                return call();
            }
            catch (Exception exception)
            {
                OnError(methodKind, exception);
                return default(T);
            }
        }

        public void Connect(Application application)
        {
            Call(ErrorMethodKind.OnConnection, () => Application = application);
        }

        public void StartupComplete()
        {
            Array custom = new object[0];
            Call(ErrorMethodKind.OnStartupComplete, () => { if (OnStartupComplete != null) OnStartupComplete(ref custom); return custom; });
        }

        public void Disconnect(ext_DisconnectMode removeMode)
        {
            Array custom = new object[0];
            Call(ErrorMethodKind.OnDisconnection, () => { if (OnDisconnection != null) OnDisconnection(removeMode, ref custom); return custom; });
        }

        /// <summary>The text of the embedded resource that the CustomUI attribute names.</summary>
        public string GetCustomUI(string ribbonID)
        {
            return Call(ErrorMethodKind.GetCustomUI, () =>
            {
                var customUI = (CustomUIAttribute)Attribute.GetCustomAttribute(GetType(), typeof(CustomUIAttribute));
                using (var reader = new StreamReader(GetType().Assembly.GetManifestResourceStream(customUI.Value)))
                {
                    return reader.ReadToEnd();
                }
            });
        }

        /// <summary>
        /// Called by regasm: writes the add-in's key under Software\Microsoft\Office\PowerPoint\Addins
        /// in the hive that its RegistryLocation names. An exception goes to the type's method marked
        /// RegisterErrorHandler.
        /// </summary>
        [ComRegisterFunction]
        public static void RegisterFunction(Type type)
        {
            try
            {
                var addin = (COMAddinAttribute)Attribute.GetCustomAttribute(type, typeof(COMAddinAttribute));
                var location = (RegistryLocationAttribute)Attribute.GetCustomAttribute(type, typeof(RegistryLocationAttribute));
                var progId = (ProgIdAttribute)Attribute.GetCustomAttribute(type, typeof(ProgIdAttribute));
                RegistryKey hive = location.Value == RegistrySaveLocation.CurrentUser ? Registry.CurrentUser : Registry.LocalMachine;
                using (RegistryKey key = hive.CreateSubKey(@"Software\Microsoft\Office\PowerPoint\Addins\" + progId.Value))
                {
                    key.SetValue("FriendlyName", addin.Name);
                    key.SetValue("Description", addin.Description);
                    key.SetValue("LoadBehavior", addin.LoadBehavior);
                }
            }
            catch (Exception exception)
            {
                foreach (MethodInfo method in type.GetMethods(BindingFlags.Public | BindingFlags.Static))
                {
                    if (method.IsDefined(typeof(RegisterErrorHandlerAttribute), false))
                    {
                        method.Invoke(null, new object[] { RegisterErrorMethodKind.Register, exception });
                        return;
                    }
                }
                throw;
            }
        }
    }
}
