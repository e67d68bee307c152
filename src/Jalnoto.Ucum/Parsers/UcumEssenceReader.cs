/*
 * Builds a UcumModel from essence XML. Load parses the document, takes version details from root
 * attributes, and walks the root's child elements by local name into prefixes, base units and
 * units. ReadUnit splits units into plain defined units and special units. After all elements are
 * read, a second pass tokenizes each special unit's function unit with Lexer and links the special
 * units it names. The Attr, Child and Text helpers give null when something is absent; Code and
 * Number throw UcumDefinitionException instead.
 */
namespace Jalnoto.Ucum.Parsers
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.Xml;
    using System.Xml.Linq;
    using Jalnoto.Ucum.Exceptions;
    using Jalnoto.Ucum.Model;
    using Jalnoto.Ucum.SpecialUnits;

    /// <summary>
    /// Reads UCUM definitions in the ucum-essence XML format (root with version, revision and
    /// revision-date; prefix, base-unit and unit elements) into a <see cref="UcumModel"/>.
    /// Namespaces are ignored, so files with and without the essence namespace are read alike.
    /// </summary>
    internal static class UcumEssenceReader
    {
        /// <summary>The manifest name of the essence file embedded in this assembly.</summary>
        public const string EmbeddedResourceName = "Jalnoto.Ucum.Data.ucum-essence.xml";

        /// <summary>Reads the essence file embedded in this assembly.</summary>
        public static UcumModel LoadEmbedded()
        {
            // GetManifestResourceStream returns null when no resource has that name, hence the
            // check. The using block disposes the stream once Load has returned.
            using (Stream stream = typeof(UcumEssenceReader).Assembly.GetManifestResourceStream(EmbeddedResourceName)) {
                if (stream == null)
                    throw new UcumDefinitionException(String.Format("The UCUM definitions {0} are missing from the assembly", EmbeddedResourceName));
                return Load(stream);
            }
        }

        /// <summary>
        /// Reads an essence file; unreadable XML, a missing code or value, or a code defined
        /// twice is a UcumDefinitionException.
        /// </summary>
        public static UcumModel Load(Stream stream)
        {
            XDocument document;
            try {
                // Only XML syntax errors are wrapped here; other exceptions from reading the
                // stream pass through unchanged.
                document = XDocument.Load(stream);
            }
            catch (XmlException ex) {
                throw new UcumDefinitionException("The UCUM definitions are not valid XML: " + ex.Message, ex);
            }
            XElement root = document.Root;
            // Missing root attributes give null version fields rather than an error.
            UcumModel model = new UcumModel(new UcumVersionDetails(Attr(root, "version"), Attr(root, "revision"), Attr(root, "revision-date")));
            try {
                // Child elements with any other local name fall through the switch and are
                // ignored.
                foreach (XElement element in root.Elements()) {
                    switch (element.Name.LocalName) {
                        case "prefix":
                            // Child returns null when there is no value element; Number then
                            // treats the text as missing and throws.
                            Prefix prefix = new Prefix(Code(element), Number(element, Child(element, "value"), "value"));
                            Describe(prefix, element);
                            model.Prefixes.Add(prefix);
                            break;
                        case "base-unit":
                            BaseUnit baseUnit = new BaseUnit(Code(element), Attr(element, "dim"));
                            Describe(baseUnit, element);
                            baseUnit.Property = Text(element, "property");
                            model.BaseUnits.Add(baseUnit);
                            break;
                        case "unit":
                            ReadUnit(model, element);
                            break;
                    }
                }
            }
            catch (ArgumentException ex) {
                // Any ArgumentException raised while adding elements to the model's collections is
                // reported as a code defined twice.
                throw new UcumDefinitionException("A code of the UCUM definitions is defined twice: " + ex.Message, ex);
            }
            // This runs after every element is read, so a function unit may name a special unit
            // defined later in the file. A missing function unit tokenizes as an empty string,
            // which yields no tokens, and Lexer errors propagate from here.
            foreach (AbstractSpecialUnit special in model.SpecialUnits.Items) {
                foreach (Token token in Lexer.Tokenize(special.FunctionUnit ?? String.Empty)) {
                    if (token.Type == TokenType.Symbol && model.SpecialUnits.ContainsCode(token.Text))
                        special.AsUnitTermList.Add((SpecialUnit)model.SpecialUnits.GetByCode(token.Text));
                }
            }
            return model;
        }

        private static void ReadUnit(UcumModel model, XElement element)
        {
            string code = Code(element);
            // Only the exact text "yes" makes a unit metric; a missing attribute means not metric.
            bool metric = Attr(element, "isMetric") == "yes";
            XElement value = Child(element, "value");
            if (value == null)
                throw new UcumDefinitionException(String.Format("Unit {0} has no value", code));
            XElement function = Child(value, "function");
            DefinedUnit unit;
            // A function child makes a unit special even without isSpecial. isSpecial="yes"
            // without a function throws.
            if (Attr(element, "isSpecial") == "yes" || function != null) {
                if (function == null)
                    throw new UcumDefinitionException(String.Format("Special unit {0} has no function", code));
                SpecialUnit special = new SpecialUnit(code, metric);
                special.FunctionName = Attr(function, "name");
                // The unit element is passed as the owner so that an error message names the
                // unit's code, not the function element.
                special.FunctionValue = Number(element, function, "value");
                // XML attribute names are case-sensitive, so "Unit" and "Code" must match the file
                // exactly.
                special.FunctionUnit = Attr(function, "Unit");
                special.Unit = Attr(value, "Unit");
                unit = special;
                model.SpecialUnits.Add(special);
            }
            else {
                unit = new DefinedUnit(code, metric);
                unit.Unit = Attr(value, "Unit");
                unit.Value = Number(element, value, "value");
                model.DefinedUnits.Add(unit);
            }
            Describe(unit, element);
            unit.Class = Attr(element, "class");
            unit.Property = Text(element, "property");
        }

        private static void Describe(Concept concept, XElement element)
        {
            // CODE, the upper-case code, is a separate attribute from Code.
            concept.CodeUC = Attr(element, "CODE");
            concept.PrintSymbol = Text(element, "printSymbol");
            // Every name child is kept, trimmed and in document order.
            foreach (XElement name in element.Elements())
                if (name.Name.LocalName == "name")
                    concept.Names.Add(name.Value.Trim());
        }

        private static string Code(XElement element)
        {
            string code = Attr(element, "Code");
            // An empty Code is rejected the same way as a missing one.
            if (String.IsNullOrEmpty(code))
                throw new UcumDefinitionException(String.Format("A {0} element has no Code", element.Name.LocalName));
            return code;
        }

        private static double Number(XElement owner, XElement element, string attribute)
        {
            string text = element == null ? null : Attr(element, attribute);
            double number;
            // TryParse fails on null text, so a missing element or attribute throws too. The
            // invariant culture makes "1e-3" and "0.5" parse the same on every machine culture.
            if (!Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                throw new UcumDefinitionException(String.Format("{0} {1} has no valid value ('{2}')", owner.Name.LocalName, Attr(owner, "Code"), text));
            return number;
        }

        private static XElement Child(XElement element, string localName)
        {
            // Only the first child with that local name is returned, and its namespace is ignored.
            foreach (XElement child in element.Elements())
                if (child.Name.LocalName == localName)
                    return child;
            return null;
        }

        private static string Text(XElement element, string localName)
        {
            XElement child = Child(element, localName);
            // XElement.Value joins all descendant text, so nested markup inside the child is
            // flattened to text.
            return child == null ? null : child.Value.Trim();
        }

        private static string Attr(XElement element, string name)
        {
            XAttribute attribute = element.Attribute(name);
            return attribute == null ? null : attribute.Value;
        }
    }
}
