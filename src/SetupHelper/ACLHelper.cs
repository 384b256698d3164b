using System;
using System.IO;
using System.Reflection;
using ActiveDs;
using System.Runtime.InteropServices;

namespace SetupHelper
{
    /// <summary>
    /// Access control helper
    /// </summary>
    public class ACLHelper
    {
        // Windows ACE inheritance flags
        private const int OBJECT_INHERIT_ACE = 0x1;
        private const int CONTAINER_INHERIT_ACE = 0x2;

        /// <summary>
        /// Get localized account name based on account display name
        /// </summary>
        /// <param name="accountName">Account display  name</param>
        /// <returns>Localized account name</returns>
        private static string GetLocalizedAccountName(string accountName)
        {
            // Comparisons ignore case, so "EVERYONE" and "everyone" both map to the localized
            // name. Any other name is returned unchanged.
            if (String.Compare(accountName, "Everyone", true) == 0)
            {
                return Helper.GetEveryoneAccountName();
            }
            else if (String.Compare(accountName, @"NT AUTHORITY\SYSTEM", true) == 0)
            {
                return Helper.GetSystemAccountName();
            }
            else if (String.Compare(accountName, @"NT AUTHORITY\NETWORK SERVICE", true) == 0)
            {
                return Helper.GetNetworkServiceAccountName();
            }
            else
            {
                return accountName;
            }
        }


        /// <summary>
        /// Get access mask based on security setting
        /// </summary>
        /// <param name="accessMaskStr"></param>
        /// <returns></returns>
        private static int GetAccessMask(string accessMaskStr)
        {
            // Each keyword found anywhere in the string ORs in one generic right. "NONE", an empty
            // string or an unknown keyword leaves the mask at 0. For example, "READ,EXEC" gives
            // GENERIC_READ | GENERIC_EXECUTE.
            int accessMask = 0;

            // Substring tests mean a value like "ALL" also matches when it is embedded in a longer
            // word.
            if (accessMaskStr.Contains("ALL"))
            {
                accessMask |= (int) ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_ALL;
            }

            if (accessMaskStr.Contains("READ"))
            {
                accessMask |= (int) ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_READ;
            }

            if (accessMaskStr.Contains("WRITE"))
            {
                accessMask |= (int) ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_WRITE;
            }

            if (accessMaskStr.Contains("EXEC"))
            {
                accessMask |= (int) ADS_RIGHTS_ENUM.ADS_RIGHT_GENERIC_EXECUTE;
            }

            return accessMask;
        }

        /// <summary>
        /// Generate INI file which contains account display name (from Active Directory view) and localized name (from OS level)
        /// </summary>
        /// <param name="outputFile">Output file name, file path can be full path or relative path</param>
        /// <returns>Error code, 0 means successfully, othe value mean error, please check troubleshooting log for more info</returns>
        internal static int GetLocalizedAccountNames(string outputFile)
        {

            // Null or empty falls back to a fixed file name next to the executing assembly.
            if (string.IsNullOrEmpty(outputFile))
            {
                outputFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\LocalizedAccoutNames.ini";
            }
            else
            {
                // Relative paths are resolved against the assembly folder, not the current working
                // directory.
                if (!Path.IsPathRooted(outputFile))	// path is not absolute path
                {
                    outputFile = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\" + outputFile;
                }
            }

            try
            {
                StreamWriter outputWriter = null;
                // Creates the file or overwrites it, so the settings file holds only this section
                // after each run.
                outputWriter = new StreamWriter(outputFile);
                outputWriter.WriteLine("[AccountName]");

                // Keys on the left are fixed tokens. Values are the account names as the operating
                // system reports them in its own language.
                outputWriter.WriteLine("{0}={1}", "EVERYONE", GetLocalizedAccountName("EVERYONE"));
                outputWriter.WriteLine("{0}={1}", "SYSTEM", GetLocalizedAccountName("NT AUTHORITY\\SYSTEM"));
                outputWriter.WriteLine("{0}={1}", "NETWORK_SERVICE", GetLocalizedAccountName("NT AUTHORITY\\NETWORK SERVICE"));

                outputWriter.Close();

                return 0;
            }
            catch
            {
                // Any failure, including a bad path or access denied, is reported only as -1 with
                // no detail.
                return -1;
            }
        }

        /// <summary>
        /// Set specified file with NTFS security descriptor
        /// </summary>
        /// <param name="filePath">Full path of file, eg: c:\Program Files\test\test.txt</param>
        /// <param name="userName">User name eg: NTAUTHORITY\Authenticated NT Users</param>
        /// <param name="accessMaskStr">Security setting to configure access mask, eg: SYNCHRONIZE, READ_DATA, WRITE_DATA, APPEND_DATA, READ_EA, WRITE_EA, EXECUTE, READ_ATTRIBUTES, WRITE_ATTRIBUTES, DELETE, READ <BR/>
        ///  In current release, READ, WRITE, EXEC, ALL and 'NONE'is can be set </param>
        /// <returns>Error code, 0 means successfully, othe value mean error, please check troubleshooting log for more info</returns>
        public static int SetFileSecurityDescriptor(string filePath, string userName, string accessMaskStr)
        {
            try
            {
                ADsSecurityUtility securityUtility = new ADsSecurityUtilityClass();
                // Built-in English names are swapped for local-language ones before matching
                // existing ACEs and before the new ACE's trustee is written.
                userName = GetLocalizedAccountName(userName);

                // Get the security descriptor from the NTFS file
                IADsSecurityDescriptor securityDescriptor = securityUtility.GetSecurityDescriptor(filePath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_FILE,
                    (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS) as IADsSecurityDescriptor;
                // Returns -1 when no descriptor comes back. Exceptions from the COM calls return
                // -9999 instead.
                if (securityDescriptor != null)
                {
                    IADsAccessControlList dacl = (IADsAccessControlList) securityDescriptor.DiscretionaryAcl;
                    // Only the first access-allowed ACE whose trustee is userName, with or without
                    // its domain ("DOMAIN\userName"), is removed. Deny ACEs are kept.
                    foreach (IADsAccessControlEntry ace in dacl)
                    {
                        // If an ACE already exists for the specified user, remove it first 
                        if ((ace.Trustee == userName || ace.Trustee.EndsWith("\\" + userName)) && (ace.AceType == (int) ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED))
                        {
                            dacl.RemoveAce(ace);
                            // Stops enumerating right after the list is changed. Any further
                            // matching ACEs stay in place next to the new one.
                            break;
                        }
                    }

                    // Add the new ACE for the specified user
                    IADsAccessControlEntry newAce = new AccessControlEntryClass();
                    newAce.Trustee = userName;
                    // No inheritance flags, so the ACE applies only to this file.
                    newAce.AceFlags = 0;
                    // A mask of 0 still adds an ACE that grants nothing. This replaces the user's
                    // earlier allowed entry with an empty one.
                    newAce.AccessMask = GetAccessMask(accessMaskStr);

                    dacl.AddAce(newAce);
                    // The changed list is assigned back so that the descriptor written below
                    // carries it.
                    securityDescriptor.DiscretionaryAcl = dacl;

                    // Set the security descriptor on the NTFS file.
                    securityUtility.SetSecurityDescriptor(filePath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_FILE, securityDescriptor,
                        (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS);

                    return 0;
                }
                else
                {
                    return -1;
                }

            }
            catch
            {
                // -9999 covers every exception, such as a missing path, an unresolvable account or
                // lack of rights to change the DACL.
                return -9999;
            }
        }

        /// <summary>
        /// Set specified folder with NTFS security descriptor
        /// </summary>
        /// <param name="folderPath">Full path of folder, eg: c:\Program Files\test\ </param>
        /// <param name="userName">User name, eg: NTAUTHORITY\Authenticated NT Users</param>
        /// <param name="accessMaskStr">Security setting to configure access mask,  eg: LIST_DIRECTORY, ADD_FILE, ADD_SUBDIRECTORY, CREATE_PIPE_INSTANCE, READ_EA, WRITE_EA, TRAVERSE, DELETE_CHILD, READ_ATTRIBUTES, WRITE_ATTRIBUTES, DELETE, READ  <BR/>
        ///  In current release, READ, WRITE, EXEC, ALL and 'NONE' can be set</param>
        /// <param name="includeSubFolder">Also set sub folder with same security descriptor</param>
        /// <returns>Error code, 0 means successfully, othe value mean error, please check troubleshooting log for more info</returns>
        public static int SetFolderSecurityDescriptor(string folderPath, string userName, string accessMaskStr, bool includeSubFolder)
        {
            try
            {
                ADsSecurityUtility securityUtility = new ADsSecurityUtilityClass();
                userName = GetLocalizedAccountName(userName);

                // Get the security descriptor from folder
                IADsSecurityDescriptor securityDescriptor = securityUtility.GetSecurityDescriptor(folderPath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_FILE,
                    (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS) as IADsSecurityDescriptor;

                // If can get the security descriptor, proceed 
                if (securityDescriptor != null)
                {
                    IADsAccessControlList dacl = (IADsAccessControlList) securityDescriptor.DiscretionaryAcl;
                    // Same rule as for files: only the first matching allowed ACE is removed, and
                    // the loop ends after the change.
                    foreach (IADsAccessControlEntry ace in dacl)
                    {
                        // If an ACE already exists for the specified user, remove it first 
                        if ((ace.Trustee == userName || ace.Trustee.EndsWith("\\" + userName)) && (ace.AceType == (int) ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED))
                        {
                            dacl.RemoveAce(ace);
                            break;
                        }
                    }

                    // Add the new ACE for the specified user
                    IADsAccessControlEntry newAce = new AccessControlEntryClass();
                    newAce.Trustee = userName;
                    // By default the ACE covers the folder only. Child files and subfolders keep
                    // what they already have.
                    newAce.AceFlags = 0;
                    newAce.AccessMask = GetAccessMask(accessMaskStr);
                    // Object inherit plus container inherit makes files and subfolders below
                    // inherit the ACE. Existing explicit ACEs on them are not touched.
                    if (includeSubFolder)
                    {
                        // applies to the allowing of subdir
                        newAce.AceFlags = OBJECT_INHERIT_ACE | CONTAINER_INHERIT_ACE;
                    }
                    dacl.AddAce(newAce);
                    securityDescriptor.DiscretionaryAcl = dacl;

                    // Set the security descriptor on the NTFS file.
                    securityUtility.SetSecurityDescriptor(folderPath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_FILE, securityDescriptor,
                        (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS);

                    return 0;
                }
                else
                {
                    // -1 means no descriptor was returned. -9999 means an exception was thrown.
                    return -1;
                }
            }
            catch
            {
                return -9999;
            }
        }


        /// <summary>
        /// Set specified registry key with NTFS security descriptor
        /// </summary>
        /// <param name="regKeyPath">Path of registry key, eg: MACHINE\SOFTWARE\Vendor\Product\WebServSchema </param>
        /// <param name="userName">User name, eg: NTAUTHORITY\Authenticated NT Users</param>
        /// <param name="accessMaskStr">Security setting to configure access mask, eg: "REG_KEY_READ", "REG_KEY_WRITE", "REG_KEY_EXECUTE", "REG_KEY_ALL_ACCESS", "REG_KEY_QUERY_VALUE", "REG_KEY_SET_VALUE", "REG_KEY_CREATE_SUB_KEY", "REG_KEY_ENUMERATE_SUB_KEYS", "REG_KEY_NOTIFY", "REG_KEY_CREATE_LINK" "DELETE", "READ_CONTROL", "WRITE_DAC", "WRITE_OWNER" <BR/>
        ///  In current release, READ, WRITE, EXEC, ALL and 'NONE' can be set</param>
        /// <param name="includeSubKeys">Also set sub registry keys with same security descriptor</param>
        /// <returns>Error code, 0 means successfully, othe value mean error, please check troubleshooting log for more info</returns>
        public static int SetRegistrySecurityDescriptor(string regKeyPath, string userName, string accessMaskStr, bool includeSubKeys)
        {
            try
            {
                ADsSecurityUtility securityUtility = new ADsSecurityUtilityClass();
                userName = GetLocalizedAccountName(userName);

                // Get the security descriptor from the registry key
                IADsSecurityDescriptor securityDescriptor = securityUtility.GetSecurityDescriptor(regKeyPath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_REGISTRY,
                    (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS) as IADsSecurityDescriptor;
                if (securityDescriptor != null)
                {
                    IADsAccessControlList dacl = (IADsAccessControlList) securityDescriptor.DiscretionaryAcl;
                    // Only the first allowed ACE whose trustee is userName (or DOMAIN\userName) is
                    // removed before the new one is added.
                    foreach (IADsAccessControlEntry ace in dacl)
                    {
                        // If an ACE already exists for the specified user, remove it first 
                        if ((ace.Trustee == userName || ace.Trustee.EndsWith("\\" + userName)) && (ace.AceType == (int) ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED))
                        {
                            dacl.RemoveAce(ace);
                            break;
                        }
                    }

                    // Add the new ACE for the specified user
                    IADsAccessControlEntry newAce = new AccessControlEntryClass();
                    newAce.Trustee = userName;
                    newAce.AceFlags = 0;
                    newAce.AccessMask = GetAccessMask(accessMaskStr);
                    // With these flags, subkeys inherit the ACE. Without them it applies to this
                    // key only.
                    if (includeSubKeys)
                    {
                        newAce.AceFlags = OBJECT_INHERIT_ACE | CONTAINER_INHERIT_ACE;
                    }

                    dacl.AddAce(newAce);
                    securityDescriptor.DiscretionaryAcl = dacl;

                    // Set the security descriptor on the registry key.
                    securityUtility.SetSecurityDescriptor(regKeyPath, (int) ADS_PATHTYPE_ENUM.ADS_PATH_REGISTRY, securityDescriptor,
                        (int) ADS_FORMAT_ENUM.ADS_FORMAT_WINDOWS);

                    return 0;
                }
                else
                {
                    return -1;
                }
            }
            catch
            {
                return -9999;
            }
        }

    }
}
