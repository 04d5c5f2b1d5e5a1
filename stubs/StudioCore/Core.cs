// Stands in for the host shell's API (namespace Honeywell.Studio.Core), which is not in this
// repository: only the types and members that 010's Provider uses, and the registry and task
// manager a host hands it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Honeywell.Studio.Core
{
	public interface IProvider
	{
		Guid Id { get; }
		void RegisterServices(IServiceRegistry serviceRegistry);
		void Initialize();
		void Close();
		bool AllowClose();
		bool AllowTargetDisconnect();
	}

	public interface ITaskModelExtender
	{
		void ExtendTaskModel(Guid taskModelType, ContextItemCollection context, TaskModel taskModel);
	}

	public interface IServiceRegistry
	{
		object GetService(Guid serviceId);
	}

	// Each service is looked up by the GUID of its interface (under Mono a type without a
	// GuidAttribute has Guid.Empty), so each interface carries its own.
	[Guid("33FA2699-BAD9-4F3A-B28D-3F3A513B7FBE")]
	public interface ITaskManager
	{
		void RegisterTaskContainerHandler(Guid id, TaskContainerHandler handler);
		void RegisterTaskGroupHandler(Guid id, TaskGroupHandler handler);
		void RegisterTaskHandler(Guid id, TaskHandler handler);
		void RegisterTaskModelExtender(Guid taskModelType, ITaskModelExtender extender);
	}

	[Guid("5F345AD3-B597-4DF8-8B99-05FB65E72FF3")]
	public interface IAuthenticationService { }

	[Guid("84901FF0-127C-49F5-8C9C-06F2551FA4D2")]
	public interface IUserPreferencesService { }

	[Guid("DB4A506B-4662-410C-9AB6-1A3B4FB20598")]
	public interface IWindowManager { }

	// The host's registry: hands out its task manager.
	public class ServiceRegistry : IServiceRegistry
	{
		public readonly TaskManager TaskManager = new TaskManager();

		public object GetService(Guid serviceId)
		{
			return serviceId == typeof(ITaskManager).GUID ? TaskManager : null;
		}
	}

	// The host's task manager: keeps what a provider registers, by Guid.
	public class TaskManager : ITaskManager
	{
		public readonly Dictionary<Guid, TaskContainerHandler> Containers = new Dictionary<Guid, TaskContainerHandler>();
		public readonly Dictionary<Guid, TaskGroupHandler> Groups = new Dictionary<Guid, TaskGroupHandler>();
		public readonly Dictionary<Guid, TaskHandler> Tasks = new Dictionary<Guid, TaskHandler>();
		public readonly Dictionary<Guid, ITaskModelExtender> Extenders = new Dictionary<Guid, ITaskModelExtender>();

		public void RegisterTaskContainerHandler(Guid id, TaskContainerHandler handler) { Containers[id] = handler; }
		public void RegisterTaskGroupHandler(Guid id, TaskGroupHandler handler) { Groups[id] = handler; }
		public void RegisterTaskHandler(Guid id, TaskHandler handler) { Tasks[id] = handler; }
		public void RegisterTaskModelExtender(Guid taskModelType, ITaskModelExtender extender) { Extenders[taskModelType] = extender; }
	}

	public class TaskContainerHandler
	{
		public readonly string Text;
		public readonly Icon Icon;

		public TaskContainerHandler(string text, Icon icon)
		{
			Text = text;
			Icon = icon;
		}
	}

	public class TaskGroupHandler
	{
		public readonly string Text;
		public readonly string ToolTip;

		public TaskGroupHandler(string text, string toolTip)
		{
			Text = text;
			ToolTip = toolTip;
		}
	}

	public delegate void TaskInvokedEventHandler(TaskInvokedEventArgs e);

	public class TaskInvokedEventArgs : EventArgs
	{
		public readonly Guid TaskId;

		public TaskInvokedEventArgs(Guid taskId)
		{
			TaskId = taskId;
		}
	}

	public class TaskHandler
	{
		public readonly string Text;
		public readonly Icon Icon;
		public readonly string Description;
		public readonly object Tag;
		private readonly TaskInvokedEventHandler mobjInvoked;

		public TaskHandler(string text, Icon icon, TaskInvokedEventHandler invoked, string description, object tag)
		{
			Text = text;
			Icon = icon;
			mobjInvoked = invoked;
			Description = description;
			Tag = tag;
		}

		// The host calls this when the user picks the task.
		public void Invoke(Guid taskId)
		{
			mobjInvoked(new TaskInvokedEventArgs(taskId));
		}
	}

	public class ContextItemCollection { }

	public class TaskModel
	{
		public readonly List<object> Children = new List<object>();
	}

	public class TaskContainer
	{
		public readonly Guid Id;
		public readonly List<TaskContainer> Children = new List<TaskContainer>();
		public readonly List<TaskGroup> TaskGroups = new List<TaskGroup>();

		public TaskContainer(Guid id) { Id = id; }
	}

	public class TaskGroup
	{
		public readonly Guid Id;
		public readonly List<Task> Tasks = new List<Task>();

		public TaskGroup(Guid id) { Id = id; }
	}

	public class Task
	{
		public readonly Guid Id;

		public Task(Guid id) { Id = id; }
	}
}
