namespace Jalnoto.Ucum.Expression
{
    using Jalnoto.Ucum.Model;

    /// <summary>
    /// A part of a unit expression: a symbol, a numeric factor, an annotation or a term in parentheses.
    /// </summary>
    internal abstract class Component
    {
    }

    /// <summary>
    /// A unit with an optional prefix and an exponent, e.g. km2.
    /// </summary>
    internal class Symbol : Component
    {
        public Symbol(Prefix prefix, UnitConcept unit, int exponent)
        {
            Prefix = prefix;
            Unit = unit;
            Exponent = exponent;
        }

        public Prefix Prefix { get; private set; }
        public UnitConcept Unit { get; private set; }
        public int Exponent { get; set; }
    }

    /// <summary>
    /// A positive integer factor, e.g. the 9 of K/9.
    /// </summary>
    internal class Factor : Component
    {
        public Factor(int value)
        {
            Value = value;
        }

        public int Value { get; private set; }
    }

    /// <summary>
    /// An annotation {…} standing on its own; it has the value 1.
    /// </summary>
    internal class Annotation : Component
    {
        public Annotation(string text)
        {
            Text = text;
        }

        public string Text { get; private set; }
    }

    /// <summary>
    /// A term: a component joined by <see cref="Op"/> to the next term. A leading solidus
    /// (e.g. /min) is a term without component whose operator is Division. A term in
    /// parentheses is itself a component.
    /// </summary>
    internal class Term : Component
    {
        public Term()
        {
            Op = Operator.Undefined;
        }

        public Component Component { get; set; }
        public Operator Op { get; set; }
        public Term Next { get; set; }
    }
}
