// Stands in for the host shell program: a short example host that drives 010's Provider through
// the shell API stand-in (stubs/StudioCore). It registers the provider, lets it extend a task
// model, shows the model's containers, groups and tasks, and runs a task when it is picked.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Honeywell.Studio.Core;

namespace StudioHost
{
	static class Program
	{
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();

			Honeywell.KBProvider.Provider objProvider = new Honeywell.KBProvider.Provider();
			ServiceRegistry objRegistry = new ServiceRegistry();
			objProvider.RegisterServices(objRegistry);
			objProvider.Initialize();

			// The shell's task model: its first child is the container the extenders add to.
			TaskModel objModel = new TaskModel();
			TaskContainer objRoot = new TaskContainer(Guid.NewGuid());
			objModel.Children.Add(objRoot);
			foreach (KeyValuePair<Guid, ITaskModelExtender> objPair in objRegistry.TaskManager.Extenders)
				objPair.Value.ExtendTaskModel(objPair.Key, new ContextItemCollection(), objModel);

			Form frmMain = new Form();
			frmMain.Text = "Tasks";
			frmMain.Width = 400;
			frmMain.Height = 350;
			TreeView tvwTasks = new TreeView();
			tvwTasks.Dock = DockStyle.Fill;
			tvwTasks.ShowNodeToolTips = true;
			tvwTasks.ImageList = new ImageList();
			frmMain.Controls.Add(tvwTasks);

			TaskManager objTasks = objRegistry.TaskManager;
			foreach (TaskContainer objContainer in objRoot.Children)
			{
				TaskContainerHandler objC = objTasks.Containers[objContainer.Id];
				TreeNode nodContainer = AddNode(tvwTasks.Nodes, objC.Text, null, objC.Icon, tvwTasks.ImageList);
				foreach (TaskGroup objGroup in objContainer.TaskGroups)
				{
					TaskGroupHandler objG = objTasks.Groups[objGroup.Id];
					TreeNode nodGroup = AddNode(nodContainer.Nodes, objG.Text, objG.ToolTip, null, tvwTasks.ImageList);
					foreach (Task objTask in objGroup.Tasks)
					{
						TaskHandler objT = objTasks.Tasks[objTask.Id];
						AddNode(nodGroup.Nodes, objT.Text, objT.Description, objT.Icon, tvwTasks.ImageList).Tag = objTask.Id;
					}
				}
			}
			tvwTasks.ExpandAll();

			// A double-click (or Enter) on a task runs its handler.
			tvwTasks.NodeMouseDoubleClick += delegate(object sender, TreeNodeMouseClickEventArgs e) { RunTask(objTasks, e.Node); };
			tvwTasks.KeyDown += delegate(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Enter) RunTask(objTasks, tvwTasks.SelectedNode); };
			frmMain.FormClosing += delegate(object sender, FormClosingEventArgs e)
			{
				if (!objProvider.AllowClose()) e.Cancel = true;
				else objProvider.Close();
			};
			Application.Run(frmMain);
		}

		static TreeNode AddNode(TreeNodeCollection colNodes, string strText, string strToolTip, System.Drawing.Icon objIcon, ImageList imlIcons)
		{
			TreeNode nodNew = colNodes.Add(strText);
			nodNew.ToolTipText = strToolTip;
			if (objIcon != null)
			{
				imlIcons.Images.Add(objIcon);
				nodNew.ImageIndex = nodNew.SelectedImageIndex = imlIcons.Images.Count - 1;
			}
			return nodNew;
		}

		static void RunTask(TaskManager objTasks, TreeNode nodTask)
		{
			if (nodTask != null && nodTask.Tag is Guid)
				objTasks.Tasks[(Guid)nodTask.Tag].Invoke((Guid)nodTask.Tag);
		}
	}
}
