/*
 * Adds a knowledge-builder section to a host shell's task pane, and launches and later closes four
 * external tools. The shell first hands over a service registry through RegisterServices.
 * Initialize then registers display handlers (a name, an icon and a click callback) for one
 * container, two groups and four tasks, and registers this object as the extender of one task
 * model. ExtendTaskModel arranges those same GUIDs into a tree. Clicking a task runs task_Invoked,
 * which finds the tool's executable from a machine registry value, starts it and records its
 * process ID with the current session name. Close walks those records and offers to kill each tool
 * still running in the same session.
 */
using System;
using System.Collections.Specialized;
using System.Windows.Forms;
using System.Resources;
using System.Drawing;
using System.Diagnostics;
using System.IO;

using Honeywell.Studio.Core;
using Microsoft.Win32;
using System.Runtime.InteropServices;


namespace Honeywell.KBProvider
{
	/// <summary>
	/// KBProvider.
	/// </summary>
	public class Provider : IProvider,ITaskModelExtender
	{		
        #region constants
        /// <summary>
        /// Opened read-only under HKEY_LOCAL_MACHINE by getClientPath, which reads the value named
        /// by strCLIENT from this key.
        /// </summary>
        internal const	string		strREGISTRYKEY				= @"SOFTWARE\Honeywell\PST\Knowledge Builder";
        internal const	string		strCLIENT					= "Client";
        /// <summary>
        /// Appended directly to the registry value with no separator, so the stored client path
        /// must already end with one.
        /// </summary>
        internal const	string		strBIN						= "Bin";
        internal static readonly string strBACKSLASH = Path.DirectorySeparatorChar.ToString();   // "\" on Windows
        /// <summary>
        /// The dispatch keys that getFullPath switches on are strKBDEVELOPER, strKBBACKUPRESTORE,
        /// strKBDELIVERYENGINE and strKBADMINTASK. The executable base names are strKB_DEVELOPER,
        /// strKBBACKUPRESTORE, strSTARTAPP and strKB_ADMINUTILITY. The base names are also the
        /// process names that CloseAllProcess matches.
        /// </summary>
        internal const	string		strKBDEVELOPER				= "KBDeveloper";
        internal const	string		strKB_DEVELOPER				= "KB_Developer";
        internal const	string		strKBBACKUPRESTORE			= "KBBackupRestore";
        internal const	string		strKBDELIVERYENGINE			= "KBDeliveryEngine";
        internal const	string		strKBADMINTASK				= "KBAdminTask";
        internal const	string		strKB_ADMINUTILITY			= "KB_AdminUtility";
        /// <summary>
        /// Compared with the text of the DialogResult returned by a Yes/No MessageBox, since
        /// DialogResult.Yes.ToString() gives "Yes".
        /// </summary>
        internal const	string		strYES						= "Yes";
        internal const	string		strEXE						= ".exe";
        /// <summary>
        /// Separates the exception source from the failing method name in the caption of every
        /// error box in this class.
        /// </summary>
        internal const  string		strDCOLON					= "::";
        internal const	string		strSTARTAPP					= "StartApp";
        #endregion
        #region member fields
        /// <summary>
        /// Maps each launched process ID, stored as a string, to the SESSIONNAME value at launch.
        /// NameValueCollection.Add on an existing key appends a comma-separated value, so a reused
        /// ID recorded twice in one session holds "S,S" and will no longer match "S" in
        /// CloseAllProcess.
        /// </summary>
        private NameValueCollection		nmProcessInfo				= null;
        private const string mstrImageResourceName = "Honeywell.KBProvider.Images";
        private const string mstrStringResourceName = "Honeywell.KBProvider.Strings";
        /// <summary>
        /// Both managers are created in Initialize and read later by task_Invoked and
        /// CloseAllProcess for captions, messages and icons.
        /// </summary>
        private ResourceManager mobjImageResources = null;
        private ResourceManager mobjStringResources = null;
        #endregion

        #region internal static fields
        /// <summary>
        /// Static, so the registry handed to RegisterServices is shared by every Provider instance;
        /// Initialize reads it and Close sets it back to null.
        /// </summary>
        internal static IServiceRegistry ServiceRegistry;
        internal static readonly Guid ITaskManagerGUID = typeof(ITaskManager).GUID;
        internal static readonly Guid IAuthenticationServiceGUID = typeof(IAuthenticationService).GUID;
        internal static readonly Guid IUserPreferencesServiceGUID = typeof(IUserPreferencesService).GUID;
        internal static readonly Guid IWindowManagerGUID = typeof(IWindowManager).GUID;
        /// <summary>
        /// The task model type passed to RegisterTaskModelExtender, so ExtendTaskModel is attached
        /// to this model type.
        /// </summary>
        internal static readonly Guid serverModelTypeGuid = new Guid("EB9B91D1-4127-4874-B2FB-3911FA06BDA9");
        /// <summary>
        /// Each GUID below is used twice: Initialize registers a handler under it, and
        /// ExtendTaskModel places a node with the same GUID in the tree; task_Invoked also compares
        /// e.TaskId against the four task GUIDs.
        /// </summary>
        internal static readonly Guid KBContainer = new Guid("A1B5BE6B-B930-4591-A1F3-9F756557FD41");
        internal static readonly Guid KBDevBkUpGroup = new Guid("FFE32EA3-F86C-4692-A4A2-DE31C1ED2E3A");
        internal static readonly Guid KBHelpTopicsGroup = new Guid("57D834AD-8A7C-4AFC-8946-4EF1EAB2350A");
        internal static readonly Guid KBAdminGroup = new Guid("EFB9825C-7234-418E-9A29-4D90AD122CFE");
        internal static readonly Guid KBDeveloperTask = new Guid("1652E75F-1D4C-4FDF-8C57-2408A02AD8A6");
        internal static readonly Guid KBBackupRestoreTask = new Guid("96F56998-DF7E-4a46-9B39-569545480796");
        internal static readonly Guid KBDeliveryEngineTask=new Guid("01D47598-25F1-4D9A-B07B-3BD71DF07C1E");
        internal static readonly Guid KBAdminTask = new Guid("56DEAA55-96BC-40ab-B280-506B46FA55F2");
		#endregion
		
        #region member variable
        /// <summary>
        /// Reassigned and closed on every getClientPath call; it holds no open key between calls.
        /// </summary>
        private RegistryKey regClientPath;
        #endregion
        #region public properties
        /// <summary>
        /// Gets the guid of theIProvider.
        /// </summary>
        public Guid Id
        {
            get 
            {
                // Returns the runtime type's GUID, which comes from a GuidAttribute on the class
                // if one is applied.
                return GetType().GUID;
            }
        }

        #endregion
		#region IProvider Implementation
		
		/// <summary>
        /// Returns the value of whether to allow the unloading of providers on disconnect
        /// </summary>
        /// <returns>
        ///     True if providers will be unloaded; False otherwise.
        /// </returns>
        public bool AllowTargetDisconnect()
        {
            return true;
        }

		/// <summary>
        /// Initializes the service registry object and registers the services to be used
        /// in the constructor.
        /// </summary>
        /// <param name="serviceRegistry">IServiceRegistry object passed in from the shell. This serviceRegistry object is used to find the available services.</param>
        public void RegisterServices(IServiceRegistry serviceRegistry)
        {
            try
            {
                // Must run before Initialize, which fetches the task manager from this registry.
                ServiceRegistry = serviceRegistry;
            }
            catch (Exception ex)
            {

                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

	
		/// <summary>
		/// Initializes the IProviderKB.  
		/// </summary>
		public void Initialize()
		{
            // All registration happens inside one try block, so the first failing resource lookup
            // or cast skips every step after it, including the creation of nmProcessInfo at the
            // end.
            try
            {
                // Registering Tasks
                ITaskManager taskManager = (ITaskManager)ServiceRegistry.GetService(ITaskManagerGUID);

                // The names resolve to the embedded Images and Strings resources in this assembly;
                // GetObject returns null for a missing key, and the ToString or Icon cast after it
                // then throws into the catch.
                mobjImageResources = new ResourceManager(mstrImageResourceName, GetType().Assembly);
                mobjStringResources = new ResourceManager(mstrStringResourceName, GetType().Assembly);

                // The container and group handlers supply only display text, an icon and a
                // tooltip; the tree placement is built separately in ExtendTaskModel.
                taskManager.RegisterTaskContainerHandler(KBContainer, new TaskContainerHandler(mobjStringResources.GetObject("KB").ToString(), (Icon)mobjImageResources.GetObject("KnowledgeBuilder")));
                taskManager.RegisterTaskGroupHandler(KBHelpTopicsGroup, new TaskGroupHandler(mobjStringResources.GetObject("HelpTopics").ToString(), mobjStringResources.GetObject("TT_HelpTopics").ToString()));
                taskManager.RegisterTaskGroupHandler(KBAdminGroup, new TaskGroupHandler(mobjStringResources.GetObject("Administration").ToString(), mobjStringResources.GetObject("TT_Administration").ToString()));
                
                // All four tasks share task_Invoked as their callback, which tells them apart by
                // e.TaskId.
                taskManager.RegisterTaskHandler(KBDeliveryEngineTask, new TaskHandler(mobjStringResources.GetObject(strKBDELIVERYENGINE).ToString(), (Icon)mobjImageResources.GetObject("KnowledgeBuilder"), new TaskInvokedEventHandler(task_Invoked), "Utility to show and search bookset contents", null));
                taskManager.RegisterTaskHandler(KBAdminTask, new TaskHandler(mobjStringResources.GetObject("KBAdmin").ToString(), (Icon)mobjImageResources.GetObject("KBAdmin"), new TaskInvokedEventHandler(task_Invoked), "Utility to change KB Server location", null));
                taskManager.RegisterTaskHandler(KBDeveloperTask, new TaskHandler(mobjStringResources.GetObject(strKBDEVELOPER).ToString(), (Icon)mobjImageResources.GetObject(strKBDEVELOPER), new TaskInvokedEventHandler(task_Invoked), "Utility to create Booksets", null));
                taskManager.RegisterTaskHandler(KBBackupRestoreTask, new TaskHandler(mobjStringResources.GetObject(Provider.strKBBACKUPRESTORE).ToString(), (Icon)mobjImageResources.GetObject(Provider.strKBBACKUPRESTORE), new TaskInvokedEventHandler(task_Invoked), "Utility to backup and restore the Booksets.Useful during migration of Booksets from one release to other ", null));
                

                // Registers this object as the ITaskModelExtender for serverModelTypeGuid.
                taskManager.RegisterTaskModelExtender(serverModelTypeGuid, this);

                // Created last, so the process list exists only when every registration above has
                // completed.
                nmProcessInfo = new System.Collections.Specialized.NameValueCollection();
               
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
		}
			
		/// <summary>
		/// Closes the IReposProviderKBController.
		/// </summary>
		public void Close()
		{
            try
            {
                // Runs before the registry is cleared, because CloseAllProcess reads string
                // resources for its prompts, and those were set up through Initialize.
                CloseAllProcess();
                ServiceRegistry = null;                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
		}

        

        /// <summary>
        /// Checks if this IProvider allows closing
        /// </summary>
        /// <returns>True</returns>
        public bool AllowClose()
        {
            bool allowClose = true;
            try
            {
                // Always true; the try/catch follows the same shape as the other members.
                return allowClose;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                return allowClose;
            }
        }
	
		#endregion
        #region task_Invoked
        /// <summary>
        /// task_Invoked.
        /// </summary>
        /// <param name="e">e.</param>
        private void task_Invoked(TaskInvokedEventArgs e)
        {
            try
            {
                Process procTask;
                string fullpath = null;
                // Each branch maps the task GUID to a getFullPath key, checks that the file
                // exists, starts it and records its ID. An unknown TaskId falls through every
                // branch and does nothing.
                if (e.TaskId == KBDeveloperTask)
                {
                    fullpath = getFullPath(strKBDEVELOPER);
                    // File.Exists returns false for a null path, so a failed registry lookup ends
                    // in the "file not found" box instead of an exception.
                    if (File.Exists(fullpath))
                    {
                        procTask = new Process();
                        procTask.StartInfo.FileName = getFullPath(strKBDEVELOPER);
                        procTask.Start();
                        // The ID is read before Dispose, because Dispose frees only the local
                        // handle and the launched tool keeps running.
                        addToHashTable(procTask.Id);
                        procTask.Dispose();
                    }
                    else
                    {

                        MessageBox.Show(mobjStringResources.GetObject("ErrFileNotFound").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else if (e.TaskId == KBBackupRestoreTask)
                {
                    fullpath = getFullPath(strKBBACKUPRESTORE);
                    if (File.Exists(fullpath))
                    {
                        
                        procTask = new Process();
                        procTask.StartInfo.FileName = getFullPath(strKBBACKUPRESTORE);
                        procTask.Start();
                        addToHashTable(procTask.Id);
                        procTask.Dispose();
                    }
                    else
                    {

                        MessageBox.Show(mobjStringResources.GetObject("ErrFileNotFound").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                }
                else if (e.TaskId == KBDeliveryEngineTask)
                {
                    fullpath = getFullPath(strKBDELIVERYENGINE);
                    if (File.Exists(fullpath))
                    {
                        
                        procTask = new Process();
                        procTask.StartInfo.FileName = getFullPath(strKBDELIVERYENGINE);
                        procTask.Start();
                        addToHashTable(procTask.Id);
                        procTask.Dispose();
                    }
                    else
                    {

                        MessageBox.Show(mobjStringResources.GetObject("ErrFileNotFound").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                else if (e.TaskId == KBAdminTask)
                {
                    fullpath = getFullPath(strKBADMINTASK);
                    if (File.Exists(fullpath))
                    {

                        procTask = new Process();
                        procTask.StartInfo.FileName = getFullPath(strKBADMINTASK);
                        procTask.Start();
                        addToHashTable(procTask.Id);
                        procTask.Dispose();
                    }
                    else
                    {

                        MessageBox.Show(mobjStringResources.GetObject("ErrFileNotFound").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        #endregion
        #region getClientPath
        private string getClientPath()
        {
            string strPath=null;
            try
            {
                regClientPath = Registry.LocalMachine.OpenSubKey(Provider.strREGISTRYKEY, false);
                // If the key is missing, OpenSubKey returns null and the next call throws into the
                // catch, which shows the error and returns null. If the Client value is absent,
                // the cast yields null and the result becomes just "Bin".
                strPath = (string)regClientPath.GetValue(Provider.strCLIENT);
                regClientPath.Close();
                // Example: a stored value of "C:\KB\Client\" becomes "C:\KB\Client\Bin".
                strPath = strPath + Provider.strBIN;
                return strPath;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return strPath;
            }
        }
        #endregion
        #region getFullPath
        private string getFullPath(string strApp)
        {
            string strFileName=null;
            try
            {
                // Each case re-reads the registry through getClientPath, then adds the separator,
                // the executable base name and ".exe". For example, strKBDELIVERYENGINE gives
                // "C:\KB\Client\Bin\StartApp.exe". Keys with no case return null.
                switch (strApp)
                {
                    case strKBDEVELOPER:
                        // When getClientPath returns null, concatenation treats null as empty,
                        // giving a bare "\KB_Developer.exe".
                        strFileName = getClientPath() + strBACKSLASH + strKB_DEVELOPER + strEXE;
                        break;
                    case strKBBACKUPRESTORE:
                        strFileName = getClientPath() + strBACKSLASH + strKBBACKUPRESTORE + strEXE;
                        break;
                    case strKBDELIVERYENGINE :
                        strFileName = getClientPath() + strBACKSLASH + strSTARTAPP + strEXE;
                        break;
                    case strKBADMINTASK:
                        strFileName = getClientPath() + strBACKSLASH + strKB_ADMINUTILITY + strEXE;
                        break;
                }
                return strFileName;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return strFileName;
            }
        }
        #endregion


        #region ITaskModelExtender Members

        /// <summary>
        /// Extend the task model
        /// </summary>
        /// <param name="taskModelType">Task Model GUID</param>
        /// <param name="context">This ContextItemCollection object contains the item names and values registered by calling RegisterContextItem on the IContextManager.</param>
        /// <param name="taskModel">The TaskModel object. This contains the TaskFolder objects containing all the default registered tasks.</param>
        public void ExtendTaskModel(Guid taskModelType, ContextItemCollection context, TaskModel taskModel)
        {
            try
            {
                // Assumes the first child of the model is a TaskContainer; anything else makes the
                // cast throw, and the catch shows the error before the KB container is added.
                TaskContainer cont = (TaskContainer)taskModel.Children[0];
                TaskContainer KBcont = new TaskContainer(KBContainer);

                // The new container is attached before its groups are filled. Later Add calls
                // change the same object, so the tree still ends up complete.
                cont.Children.Add(KBcont);

                // The help-topics group holds only the delivery engine task.
                TaskGroup tg = new TaskGroup(KBHelpTopicsGroup);
                tg.Tasks.Add(new Task(KBDeliveryEngineTask));
                

                // The administration group holds the admin, developer and backup/restore tasks,
                // added in that display order.
                TaskGroup tg2 = new TaskGroup(KBAdminGroup);
                tg2.Tasks.Add(new Task(KBAdminTask));
                tg2.Tasks.Add(new Task(KBDeveloperTask));
                tg2.Tasks.Add(new Task(KBBackupRestoreTask));

               
                KBcont.TaskGroups.Add(tg);
                KBcont.TaskGroups.Add(tg2);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        #endregion

        #region CloseAllProcess
        private void CloseAllProcess()
        {

            string strYesNo = null;

            string sessionName=null;
            
            Process procApp = null;
            
            try
            {
                // Only records whose stored session equals the current SESSIONNAME are considered.
                // string.Compare treats two nulls as equal, so records made with the variable
                // unset still match when it is unset now.
                sessionName = System.Environment.GetEnvironmentVariable("SESSIONNAME");
                System.Diagnostics.Process.GetProcesses();
                // Indexes walk the collection's distinct keys, one per recorded process ID.
                for(int iCounter=0;iCounter < nmProcessInfo.Count ;iCounter++)
                {
                    if (string.Compare(nmProcessInfo.Get(iCounter), sessionName, false) == 0)
                    {
                        try
                        {
                            // If the process has exited, GetProcessById throws ArgumentException.
                            // The empty inner catch swallows it, and failures from Kill or the
                            // command-line read as well, so the loop goes on with the next record.
                            procApp = Process.GetProcessById(int.Parse(nmProcessInfo.GetKey(iCounter)));
                            // Under Mono a .NET tool runs as "mono-sgen <tool>.exe": take its name from the command line.
                            string strName = procApp.ProcessName.StartsWith("mono") ? Path.GetFileNameWithoutExtension(File.ReadAllText("/proc/" + procApp.Id + "/cmdline").Split('\0')[1].Replace('\\', '/')) : procApp.ProcessName;
                            // The name checks below limit kills to the four known tools, so an ID
                            // that the system has since reused for an unrelated program is left
                            // alone.
                            if (procApp != null)
                            {
                                // Each matching tool gets its own Yes/No prompt, and the process
                                // is killed only when the answer is Yes; No leaves it running.
                                if (strName.Equals(Provider.strSTARTAPP))
                                {
                                    strYesNo = (MessageBox.Show(mobjStringResources.GetObject("KBDEClose").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)).ToString();

                                    if (Provider.strYES.Equals(strYesNo))
                                    {
                                        procApp.Kill();
                                    }
                                }

                                else if (strName.Equals(Provider.strKB_ADMINUTILITY))
                                {
                                    strYesNo = (MessageBox.Show(mobjStringResources.GetObject("KBAUClose").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)).ToString();

                                    if (Provider.strYES.Equals(strYesNo))
                                    {
                                        procApp.Kill();
                                    }
                                }
                                else if (strName.Equals(Provider.strKBBACKUPRESTORE))
                                {
                                    strYesNo = (MessageBox.Show(mobjStringResources.GetObject("KBBRClose").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)).ToString();

                                    if (Provider.strYES.Equals(strYesNo))
                                    {
                                        procApp.Kill();
                                    }
                                }
                                else if (strName.Equals(Provider.strKB_DEVELOPER))
                                {
                                    strYesNo = (MessageBox.Show(mobjStringResources.GetObject("KBDClose").ToString(), mobjStringResources.GetObject("KBProvider").ToString(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)).ToString();

                                    if (Provider.strYES.Equals(strYesNo))
                                    {
                                        procApp.Kill();
                                    }
                                }
                            }
                        }
                        catch
                        {
                            
                        }

                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show(ex.Message,ex.Source + Provider.strDCOLON+ex.TargetSite.Name,MessageBoxButtons.OK,MessageBoxIcon.Error);
            }
        }
        #endregion
        
        #region addToHashTable
        private void addToHashTable(int iProcessID)
        {
            try
            {
                // Tags the ID with the session that started it, so CloseAllProcess in another
                // terminal session leaves it alone.
                string sessionName = System.Environment.GetEnvironmentVariable("SESSIONNAME");
                // Throws into the catch if nmProcessInfo is still null because Initialize did not
                // reach its last step.
                nmProcessInfo.Add(iProcessID.ToString(), sessionName);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ex.Source + Provider.strDCOLON + ex.TargetSite.Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        #endregion
    }
}
