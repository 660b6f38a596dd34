/*
 * Registers or removes a ScanSnap extension entry under HKEY_LOCAL_MACHINE, driven by command-line
 * arguments. Main picks the vendor key path by operating-system bitness, makes sure the ScanSnap
 * Extension key and the named subkey exist, and then passes the open subkey to Register, which
 * writes the values; a trailing "D" argument sends control to DesRegister instead.
 */
using Microsoft.Win32;
using System;
using System.IO;

namespace ScanSnapInterfaceRegisterExe
{
    class Program
    {
        /// <summary>
        /// Expects three arguments in order: the extension key name, the full application path and
        /// the settings file path. Fewer than three throws IndexOutOfRangeException before any
        /// registry change. A fourth argument "D" removes the key instead ("R" registers).
        /// </summary>
        static void Main(string[] args)
        {
            string keyname = args[0];
            // The removal branch reads only the key name, so the path arguments are never used.
            if (args.Length > 3 && args[3] == "D")
            {
                DesRegister(keyname);
                return;
            }
            string pathappname = args[1];
            string iniPath = args[2];
            string parentRegKeyPath = string.Empty;
            string vendorRegKeyPath = string.Empty;

            //注册表的项位置需要根据系统进行判断，不同操作系统注册表项不一致。
            if (Environment.Is64BitOperatingSystem == true)
            {
                // On a 64-bit system the path goes through Wow6432Node, the registry area used by
                // 32-bit programs.
                parentRegKeyPath = "SOFTWARE\\Wow6432Node\\PFU\\ScanSnap Extension\\";
                vendorRegKeyPath = "SOFTWARE\\Wow6432Node\\PFU\\";
            }
            else
            {
                parentRegKeyPath = "SOFTWARE\\PFU\\ScanSnap Extension\\";
                vendorRegKeyPath = "SOFTWARE\\PFU\\";
            }
         
            RegistryKey pfuKey = Registry.LocalMachine.OpenSubKey(parentRegKeyPath, true);

            //判断ScanSnap Extension注册表项是否存在，null表示注册表项不存在。
            if (pfuKey == null)
            {
                RegistryKey vendorKey = Registry.LocalMachine.OpenSubKey(vendorRegKeyPath, true);
                //判断PFU注册表项是否存在，null表示注册表项不存在。
                if (vendorKey == null)
                {
                    // Without the vendor key nothing is created, and the program exits without an
                    // error or message.
                    return;
                }
                else
                {
                    vendorKey.CreateSubKey("ScanSnap Extension");
                    vendorKey.Close();
                    // The key returned by CreateSubKey is discarded, so the new key is reopened
                    // here for writing.
                    pfuKey = Registry.LocalMachine.OpenSubKey(parentRegKeyPath, true);
                }
            }

            //获取处理插件名称
            RegistryKey subkey = pfuKey.OpenSubKey(keyname, true);
            if (subkey == null) 
            {
                //如果插件名称不存在于注册表中，则创建插件注册表项。
                pfuKey.CreateSubKey(keyname);
                subkey = pfuKey.OpenSubKey(keyname, true);
            }

            // Closing the parent leaves the subkey that is already open still usable.
            pfuKey.Close();
            
            Register(subkey, keyname, pathappname, iniPath);

            subkey.Close();
        }

        static void Register(RegistryKey key, string appname, string pathappname, string iniPath)
        {
            key.SetValue(string.Empty, pathappname);
            
            key.SetValue("Config", iniPath);

            // Path holds only the folder, so C:\Apps\Tool.exe gives C:\Apps, while the unnamed
            // default value keeps the full path.
            key.SetValue("Path", Path.GetDirectoryName(pathappname));

        }

      
        static void DesRegister(string KeyName)
        {
            RegistryKey pfuKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\PFU\\ScanSnap Extension\\", true);
            pfuKey.DeleteSubKey(KeyName);
            pfuKey.Close();
        }
    }
}
