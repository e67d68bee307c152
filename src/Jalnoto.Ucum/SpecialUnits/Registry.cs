namespace Jalnoto.Ucum.SpecialUnits
{
    using System.Collections.Generic;

    /// <summary>
    /// The registry of special unit handlers, found by the code of their special unit.
    /// </summary>
    internal class Registry
    {
        Dictionary<string, ISpecialUnitHandler> m_Handlers = new Dictionary<string, ISpecialUnitHandler>();

        /// <summary>
        /// Creates the registry with the handlers of the special units Cel, [degF] and [pH].
        /// </summary>
        public static Registry CreateDefault()
        {
            Registry registry = new Registry();
            registry.Register(new SpecialUnitHandler("Cel", "K", 1m, ConversionMethod.Add, 273.15m));
            registry.Register(new SpecialUnitHandler("[degF]", "K", 5m / 9m, ConversionMethod.Add, 459.67m));
            registry.Register(new SpecialUnitHandler("[pH]", "mol/l", 1m, ConversionMethod.NegativeLog10, 0m));
            return registry;
        }

        /// <summary>Adds or replaces the handler of its code.</summary>
        public void Register(ISpecialUnitHandler handler)
        {
            m_Handlers[handler.Code] = handler;
        }

        /// <summary>The handler of the code, or null.</summary>
        public ISpecialUnitHandler Get(string code)
        {
            ISpecialUnitHandler handler;
            if (code != null && m_Handlers.TryGetValue(code, out handler))
                return handler;
            return null;
        }
    }
}
