// Stand-in for Office.Core (ribbon interfaces, document properties), the VSTO runtime that
// loads an add-in (AddInBase and its factories) and the Scripting.Dictionary COM class.
namespace Microsoft.Office.Core
{
    using System;
    using System.Collections;
    using System.Collections.Generic;

    public interface IRibbonExtensibility { string GetCustomUI(string RibbonID); }
    public interface IRibbonUI { void Invalidate(); void InvalidateControl(string ControlID); }
    public interface IRibbonControl { string Id { get; } }

    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4 }

    public class DocumentProperty
    {
        private readonly DocumentProperties owner;
        internal DocumentProperty(DocumentProperties owner, string name) { this.owner = owner; Name = name; }
        public string Name { get; private set; }
        public object Value { get { return owner.values[Name]; } set { owner.values[Name] = value; } }
        public void Delete() { owner.values.Remove(Name); }
    }

    public class DocumentProperties : IEnumerable
    {
        internal readonly Dictionary<string, object> values = new Dictionary<string, object>();
        internal void set(string name, object value) { values[name] = value; }

        public DocumentProperty this[object Index]
        {
            get
            {
                string name = Index is Microsoft.Office.Interop.Word.WdBuiltInProperty ? ((Microsoft.Office.Interop.Word.WdBuiltInProperty)Index == Microsoft.Office.Interop.Word.WdBuiltInProperty.wdPropertyTemplate ? "Template" : Index.ToString()) : Index.ToString();
                if (!values.ContainsKey(name)) throw new ArgumentException("Value does not fall within the expected range.");
                return new DocumentProperty(this, name);
            }
        }

        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            values[Name] = Value;
            return new DocumentProperty(this, Name);
        }

        public IEnumerator GetEnumerator()
        {
            foreach (string name in values.Keys) yield return new DocumentProperty(this, name);
        }
    }
}

namespace Microsoft.VisualStudio.Tools.Applications.Runtime
{
    [System.AttributeUsage(System.AttributeTargets.Class)]
    public class StartupObjectAttribute : System.Attribute
    {
        public StartupObjectAttribute(int index) { }
    }
}

namespace Microsoft.Office.Tools
{
    using System;
    using System.ComponentModel;

    public class CachedDataHost
    {
        public bool IsCacheInitialized { get { return false; } }
        public void FillCachedData(object host) { }
        public void StartCaching(object host, string name) { }
        public void StopCaching(object host, string name) { }
        public bool IsCached(object host, string name) { return false; }
        public bool NeedsFill(object host, string name) { return false; }
    }

    public class CustomTaskPaneCollection : IDisposable, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public void Dispose() { }
    }

    public class SmartTagCollection : IDisposable, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public void Dispose() { }
    }

    public interface Factory
    {
        Microsoft.Office.Tools.Ribbon.RibbonFactory GetRibbonFactory();
    }

    /// <summary>
    /// The VSTO add-in base: the host runs Initialize and InitializeDataBindings, loads the
    /// ribbon, then FinishInitialization (which raises Startup through OnStartup), and OnShutdown
    /// at the end.
    /// </summary>
    public abstract class AddInBase : IDisposable
    {
        private readonly IServiceProvider serviceProvider;

        protected AddInBase(Factory factory, IServiceProvider serviceProvider, string primaryCookie, string identifier)
        {
            this.serviceProvider = serviceProvider;
        }

        public event EventHandler Startup;
        public event EventHandler Shutdown;

        /// <summary>
        /// Gives null here rather than the data host that VSTO supplies.
        /// </summary>
        protected CachedDataHost DataHost { get { return null; } }

        protected virtual void Initialize() { }
        protected virtual void InitializeDataBindings() { }
        protected virtual void FinishInitialization() { }
        protected virtual void OnStartup() { if (Startup != null) Startup(this, EventArgs.Empty); }
        protected virtual void OnShutdown() { if (Shutdown != null) Shutdown(this, EventArgs.Empty); }
        protected virtual object RequestService(Guid serviceGuid) { return null; }
        protected virtual Microsoft.Office.Core.IRibbonExtensibility CreateRibbonExtensibilityObject() { return null; }
        protected void BeginInit() { }
        protected void EndInit() { }

        /// <summary>Hands out the host's object that the service provider gives for the type.</summary>
        protected T GetHostItem<T>(Type type, string name)
        {
            return (T)serviceProvider.GetService(type);
        }

        public void Dispose() { }

        // The host runner calls these, as VSTO does.
        public void RunInitialize() { Initialize(); InitializeDataBindings(); }
        public void RunFinishInitialization() { FinishInitialization(); }
        public Microsoft.Office.Core.IRibbonExtensibility RunCreateRibbonExtensibilityObject() { return CreateRibbonExtensibilityObject(); }
        public void RunShutdown() { OnShutdown(); }
    }
}

namespace Microsoft.Office.Tools.Word
{
    public interface ApplicationFactory : Microsoft.Office.Tools.Factory
    {
        Microsoft.Office.Tools.CustomTaskPaneCollection CreateCustomTaskPaneCollection(System.IServiceProvider serviceProvider, object host, string primaryCookie, string identifier, object containerComponent);
        Microsoft.Office.Tools.SmartTagCollection CreateSmartTagCollection(System.IServiceProvider serviceProvider, object host, string primaryCookie, string identifier, object containerComponent);
    }
}

namespace Microsoft.Office.Tools.Ribbon
{
    public class RibbonFactory { }

    public class RibbonCollectionBase
    {
        protected RibbonCollectionBase(RibbonFactory factory) { }
    }
}

namespace Scripting
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    /// <summary>Stand-in for the Scripting.Dictionary COM class: keys in the order added.</summary>
    [ProgId("Scripting.Dictionary")]
    public class Dictionary : IEnumerable
    {
        private readonly List<object> keys = new List<object>();
        private readonly Dictionary<object, object> items = new Dictionary<object, object>();
        public int Count { get { return keys.Count; } }
        public void Add(object Key, object Item) { items.Add(Key, Item); keys.Add(Key); }
        public bool Exists(object Key) { return items.ContainsKey(Key); }
        public object this[object Key]
        {
            // A missing key gives null and is not added. The COM Dictionary instead adds the key
            // with an empty value when it is read.
            get { object v; return items.TryGetValue(Key, out v) ? v : null; }
            set { if (!items.ContainsKey(Key)) keys.Add(Key); items[Key] = value; }
        }
        public IEnumerator GetEnumerator() { return keys.GetEnumerator(); }
    }
}
