// Stand-in for the Windows Task Scheduler as the TaskScheduler package (Microsoft.Win32.TaskScheduler) shows it,
// with the members SolneRel calls. That package reaches the scheduler through COM, which this machine lacks; this one
// keeps each registered task as an XML file in the folder named by the environment variable TASKSCHEDULER_DIR
// (default: <local app data>/TaskScheduler). It registers, reads and deletes tasks; it does not run them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public enum TaskCreation { ValidateOnly = 1, Create = 2, Update = 4, CreateOrUpdate = 6, Disable = 8, DontAddPrincipalAce = 0x10, IgnoreRegistrationTriggers = 0x20 }
    public enum TaskLogonType { None, Password, S4U, InteractiveToken, Group, ServiceAccount, InteractiveTokenOrPassword }

    public sealed class TaskService : Component
    {
        /// <summary>The folder that holds the task files.</summary>
        internal static string Store
        {
            get
            {
                var dir = Environment.GetEnvironmentVariable("TASKSCHEDULER_DIR");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskScheduler");
                Directory.CreateDirectory(dir);
                return dir;
            }
        }

        /// <summary>The store for a change: a read-only store folder refuses it, as the scheduler refuses a caller without rights.</summary>
        internal static string WritableStore
        {
            get
            {
                var dir = Store;
                if ((File.GetAttributes(dir) & FileAttributes.ReadOnly) != 0) throw new UnauthorizedAccessException("Access is denied. (" + dir + ")");
                return dir;
            }
        }

        public TaskFolder RootFolder => new TaskFolder();
        public TaskDefinition NewTask() => new TaskDefinition();

        /// <summary>The registered task of that name, or null when there is none.</summary>
        public Task GetTask(string taskPath)
        {
            var file = Path.Combine(Store, taskPath.TrimStart('\\'));
            return File.Exists(file) ? new Task(Path.GetFileName(file), new TaskDefinition { XmlText = File.ReadAllText(file) }) : null;
        }
    }

    public sealed class TaskFolder
    {
        internal TaskFolder() { }

        /// <summary>
        /// The password and sddl arguments are ignored here, and only the Create and Update bits of
        /// createType are read, so a task registered with TaskCreation.Disable stays enabled,
        /// unlike the package, which passes them to the scheduler and registers the task disabled.
        /// </summary>
        public Task RegisterTaskDefinition(string path, TaskDefinition definition, TaskCreation createType, string userId,
            string password = null, TaskLogonType logonType = TaskLogonType.S4U, string sddl = null)
        {
            var name = path.TrimStart('\\');
            var exists = File.Exists(Path.Combine(TaskService.Store, name));
            if (exists && (createType & TaskCreation.Update) == 0)
                throw new COMException("Cannot create a file when that file already exists. (" + name + ")", unchecked((int)0x800700B7));
            if (!exists && (createType & TaskCreation.Create) == 0)
                throw new COMException("The system cannot find the file specified. (" + name + ")", unchecked((int)0x80070002));
            definition.Principal.UserId = userId;
            definition.Principal.LogonType = logonType;
            var task = new Task(name, definition);
            task.RegisterChanges();
            return task;
        }

        public void DeleteTask(string name, bool exceptionOnNotExists = true)
        {
            var file = Path.Combine(TaskService.WritableStore, name.TrimStart('\\'));
            if (File.Exists(file)) File.Delete(file);
            else if (exceptionOnNotExists) throw new FileNotFoundException("The system cannot find the file specified.", name);
        }
    }

    public class Task : IDisposable
    {
        internal Task(string name, TaskDefinition definition) { Name = name; Definition = definition; }
        public string Name { get; }
        public TaskDefinition Definition { get; }
        public bool Enabled
        {
            get => Definition.Settings.Enabled;
            set { Definition.Settings.Enabled = value; RegisterChanges(); }
        }

        /// <summary>Writes the definition back to the task's file.</summary>
        public void RegisterChanges() => File.WriteAllText(Path.Combine(TaskService.WritableStore, Name), Definition.XmlText);
        /// <summary>
        /// Dispose does nothing in this stub, while the package's Task releases its COM object
        /// here.
        /// </summary>
        public void Dispose() { }
    }

    public sealed class TaskRegistrationInfo
    {
        public string Description { get; set; }
    }

    public sealed class TaskPrincipal
    {
        public string UserId { get; set; }
        public TaskLogonType LogonType { get; set; }
    }

    public sealed class TaskSettings
    {
        public bool Enabled { get; set; } = true;
    }

    public sealed class TaskDefinition
    {
        public TaskRegistrationInfo RegistrationInfo { get; private set; } = new TaskRegistrationInfo();
        public TaskPrincipal Principal { get; private set; } = new TaskPrincipal();
        public TaskSettings Settings { get; private set; } = new TaskSettings();
        public TriggerCollection Triggers { get; } = new TriggerCollection();
        public ActionCollection Actions { get; } = new ActionCollection();

        /// <summary>The task as the XML that its file holds.</summary>
        public string XmlText
        {
            // The XML here is this stub's own layout of the writable properties, not the Task
            // Scheduler schema that the package's XmlText reads and writes.
            get => new XElement("Task",
                Props("RegistrationInfo", RegistrationInfo),
                new XElement("Triggers", Triggers.Select(t => Props(t.GetType().Name, t))),
                new XElement("Principals", Props("Principal", Principal)),
                Props("Settings", Settings),
                new XElement("Actions", Actions.Select(a => Props("Exec", a)))).ToString();
            set
            {
                var x = XElement.Parse(value);
                RegistrationInfo = Load(x.Element("RegistrationInfo"), new TaskRegistrationInfo());
                Principal = Load(x.Element("Principals")?.Element("Principal"), new TaskPrincipal());
                Settings = Load(x.Element("Settings"), new TaskSettings());
                Triggers.Clear();
                foreach (var e in x.Element("Triggers").Elements("DailyTrigger")) Triggers.Add(Load(e, new DailyTrigger()));
                Actions.Clear();
                foreach (var e in x.Element("Actions").Elements("Exec")) Actions.Add(Load(e, new ExecAction()));
            }
        }

        static IEnumerable<PropertyInfo> Writable(object o) => o.GetType().GetProperties().Where(p => p.CanWrite);

        static XElement Props(string name, object o) => new XElement(name, Writable(o).Select(p => new XElement(p.Name,
            p.GetValue(o) is DateTime d ? d.ToString("o") : TypeDescriptor.GetConverter(p.PropertyType).ConvertToInvariantString(p.GetValue(o)))));

        static T Load<T>(XElement e, T o)
        {
            foreach (var p in Writable(o).Where(p => e?.Element(p.Name) != null))
            {
                var v = e.Element(p.Name).Value;
                p.SetValue(o, p.PropertyType == typeof(DateTime) ? DateTime.Parse(v, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                    : TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(v));
            }
            return o;
        }
    }

    public abstract class Trigger
    {
        public DateTime StartBoundary { get; set; } = DateTime.Now;
    }

    public sealed class DailyTrigger : Trigger
    {
        public DailyTrigger(short daysInterval = 1) { DaysInterval = daysInterval; }
        public short DaysInterval { get; set; }
        /// <summary>The schedule in words, as the Task Scheduler shows it.</summary>
        public override string ToString() => "At " + StartBoundary.ToShortTimeString() + (DaysInterval == 1 ? " every day" : " every " + DaysInterval + " days");
    }

    public abstract class Action { }

    public class ExecAction : Action
    {
        public ExecAction() { }
        public ExecAction(string path, string arguments, string workingDirectory) { Path = path; Arguments = arguments; WorkingDirectory = workingDirectory; }
        public string Path { get; set; }
        public string Arguments { get; set; }
        public string WorkingDirectory { get; set; }
    }

    public sealed class TriggerCollection : Collection<Trigger>
    {
        public TTrigger Add<TTrigger>(TTrigger unboundTrigger) where TTrigger : Trigger { Items.Add(unboundTrigger); return unboundTrigger; }
    }

    public sealed class ActionCollection : Collection<Action>
    {
        public TAction Add<TAction>(TAction action) where TAction : Action { Items.Add(action); return action; }
    }

    /// <summary>The package's collection members that SolneRel uses: Count, the indexer, For Each.</summary>
    public abstract class Collection<T> : IEnumerable<T>
    {
        internal readonly List<T> Items = new List<T>();
        public int Count => Items.Count;
        public T this[int index] => Items[index];
        internal void Clear() => Items.Clear();
        public IEnumerator<T> GetEnumerator() => Items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
