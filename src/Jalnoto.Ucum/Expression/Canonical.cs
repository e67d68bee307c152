namespace Jalnoto.Ucum.Expression
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Text;

    /// <summary>
    /// The canonical form of a unit expression: a factor times powers of base units.
    /// </summary>
    internal class Canonical
    {
        SortedDictionary<string, int> m_Units = new SortedDictionary<string, int>(StringComparer.Ordinal);

        public Canonical(double value)
        {
            Value = value;
        }

        /// <summary>The factor.</summary>
        public double Value { get; set; }

        /// <summary>The exponents of the base units, by base unit code (no zero exponents).</summary>
        public SortedDictionary<string, int> Units {
            get { return m_Units; }
        }

        public static Canonical ForBaseUnit(string code)
        {
            Canonical c = new Canonical(1.0);
            c.m_Units[code] = 1;
            return c;
        }

        /// <summary>Multiplies (or with divide, divides) this form by another one.</summary>
        public void Combine(Canonical other, bool divide)
        {
            Value = divide ? Value / other.Value : Value * other.Value;
            foreach (KeyValuePair<string, int> unit in other.m_Units)
                AddExponent(unit.Key, divide ? -unit.Value : unit.Value);
        }

        /// <summary>Raises this form to the power.</summary>
        public void Power(int exponent)
        {
            Value = Math.Pow(Value, exponent);
            foreach (string code in new List<string>(m_Units.Keys))
                m_Units[code] = m_Units[code] * exponent;
        }

        /// <summary>Whether both forms have the same base unit exponents (are commensurable).</summary>
        public bool IsCommensurable(Canonical other)
        {
            if (m_Units.Count != other.m_Units.Count)
                return false;
            foreach (KeyValuePair<string, int> unit in m_Units) {
                int exp;
                if (!other.m_Units.TryGetValue(unit.Key, out exp) || exp != unit.Value)
                    return false;
            }
            return true;
        }

        /// <summary>The base unit powers as a UCUM expression, e.g. g.m.s-2; 1 when there are none.</summary>
        public string UnitsText {
            get {
                if (m_Units.Count == 0)
                    return "1";
                StringBuilder text = new StringBuilder();
                foreach (KeyValuePair<string, int> unit in m_Units) {
                    if (text.Length > 0)
                        text.Append('.');
                    text.Append(unit.Key);
                    if (unit.Value != 1)
                        text.Append(unit.Value.ToString(CultureInfo.InvariantCulture));
                }
                return text.ToString();
            }
        }

        private void AddExponent(string code, int exponent)
        {
            int current;
            m_Units.TryGetValue(code, out current);
            current += exponent;
            if (current == 0)
                m_Units.Remove(code);
            else
                m_Units[code] = current;
        }
    }
}
