using System;
using System.Collections.Generic;
using System.Reflection;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Provides methods to create components and subcomponents from dynamically loaded assemblies.  This enables
    /// users to specify different components to solve the problem at runtime.
    /// </summary>
    class ComponentFactory
    {
        #region Private Members
        Dictionary<string, Type> knowncomponents;
        Dictionary<string, Type> knownsubcomponents;
        HashSet<Assembly> scannedassemblies = new HashSet<Assembly>();

        /// <summary>
        /// A singleton component factory.
        /// </summary>
        static readonly ComponentFactory instance = new ComponentFactory();
        #endregion

        #region Static Properties
        /// <summary>
        /// A singleton component factory.
        /// </summary>
        internal static ComponentFactory Instance
        {
            get { return instance; }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Searches the assembly specified in the dll string for a component of the type specified in the type string.  When
        /// found, it will create an instance of this type.
        /// </summary>
        /// <param name="name">The name of the component instance</param>
        /// <param name="type">The name of the component type</param>
        /// <param name="dll">The name of the dynamically loaded library</param>
        /// <param name="info">The simulation information</param>
        /// <returns>The created component</returns>
        public Component CreateComponent(string name, string type, string dll, SimulationInfo info)
        {
            // Keys are assembly name plus type name, while discovered types are stored under their
            // FullName. A hit therefore needs the type's namespace to equal the dll string.
            var key = dll + '.' + type;
            Component component;

            // Each assembly is searched for classes derived from Component.
            Type t;
            if (!knowncomponents.TryGetValue(key, out t))
            {
                // Check for already loaded assemblies
                Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
                foreach (Assembly openedassembly in assemblies)
                {
                    // Reaching this point with the assembly already loaded means its types were
                    // scanned earlier and the key still did not match, so loading again would not
                    // help.
                    if (openedassembly.FullName == dll)
                    {
                        // This shouldn't happen...
                        throw new SimulationFrameworkException("Requested assembly \"" + openedassembly.FullName + "\" is already loaded, but type \"" + type + "\" could not be found");
                    }
                }

                //Does not contains assembly, try to open it and try again
                Assembly a = Assembly.Load(dll);
                if (!scannedassemblies.Add(a))
                {
                    throw new SimulationFrameworkException("Requested component type \"" + key + "\" not found in assembly \"" + dll + "\"");
                }

                foreach (Type potentialcomponent in a.GetTypes())
                {
                    if (potentialcomponent.IsClass)
                    {
                        if (potentialcomponent.IsSubclassOf(typeof(Component)))
                        {
                            // Add throws on a duplicate FullName, so two assemblies that define
                            // the same full type name cannot both be scanned.
                            knowncomponents.Add(potentialcomponent.FullName, potentialcomponent);
                        }

                        if (potentialcomponent.IsSubclassOf(typeof(SubComponent)))
                        {
                            knownsubcomponents.Add(potentialcomponent.FullName, potentialcomponent);
                        }
                    }
                }

                // Try again
                if (!knowncomponents.TryGetValue(key, out t))
                {
                    throw new SimulationFrameworkException("Requested component type \"" + key + "\" not found in assembly \"" + dll + "\"");
                }
            }

            // Create a new instance of the component.
            ConstructorInfo creator = t.GetConstructor(new Type[] { typeof(string), typeof(SimulationInfo) });
            // Components must have a public constructor taking (string, SimulationInfo); without
            // one, creator is null and Invoke fails.
            component = (Component)(creator.Invoke(new object[] { name, info }));
            return component;
        }

        /// <summary>
        /// Searches the assembly that contains the parent component for a subcomponent of the type specified in the type 
        /// string.  When found, it will create an instance of this type
        /// </summary>
        /// <param name="parent">The parent component that this subcomponent will be a part of.</param>
        /// <param name="name">The name of the subcomponent</param>
        /// <param name="type">The name of the subcomponent type</param>
        /// <returns>The created subcomponent</returns>
        public SubComponent CreateSubComponent(Component parent, string name, string type)
        {
            // For subcomponents, we assume the parent is in the same library as the subcomponent is
            var key = parent.GetType().Namespace + '.' + type;
            SubComponent sub;
            Type t;
            // Subcomponents are only registered as a side effect of CreateComponent loading their
            // assembly, so the parent's library must have been loaded through this factory first.
            if (!knownsubcomponents.TryGetValue(key, out t))
            {
                throw new SimulationFrameworkException("Requested component type \"" + key + "\" not found");
            }

            // Create a new instance of the component.
            ConstructorInfo creator = t.GetConstructor(new Type[] { typeof(Component), typeof(string) });
            // Subcomponents need a public constructor taking (Component, string).
            sub = (SubComponent)(creator.Invoke(new object[] { parent, name }));
            return sub;
        }

        /// <summary>
        /// Default constructor.
        /// </summary>
        public ComponentFactory()
        {
            knowncomponents = new Dictionary<string, Type>();
            knownsubcomponents = new Dictionary<string, Type>();
        }
        #endregion
    }
}
