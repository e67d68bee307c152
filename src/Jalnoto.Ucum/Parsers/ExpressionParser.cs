/*
 * Turns a unit expression string into a right-linked chain of terms by recursive descent over the
 * lexer's tokens. Parse resets the tokens and the cursor and handles an optional leading solidus.
 * It then hands off to ParseTerm, which reads one component and recurses for the rest after a
 * period or solidus. ParseComponent reads a symbol with its exponent, an integer factor, an
 * annotation or a parenthesized term, and ResolveSymbol maps symbol text to a unit with an
 * optional prefix. The tokens and the cursor are fields, so one Parse must return before the next
 * starts on the same instance.
 */
namespace Jalnoto.Ucum.Parsers
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using Jalnoto.Ucum.Exceptions;
    using Jalnoto.Ucum.Expression;
    using Jalnoto.Ucum.Model;

    /// <summary>
    /// Parses a UCUM unit expression into a chain of <see cref="Term"/>s, resolving each symbol
    /// into an optional prefix and a unit of the model.
    /// </summary>
    internal class ExpressionParser
    {
        UcumModel m_Model;
        List<Prefix> m_Prefixes;
        string m_Expression;
        List<Token> m_Tokens;
        int m_Index;

        public ExpressionParser(UcumModel model)
        {
            m_Model = model;
            // longer prefix codes first, so da is tried before d
            m_Prefixes = new List<Prefix>(model.Prefixes.Items);
            m_Prefixes.Sort(delegate(Prefix a, Prefix b) { return b.Code.Length.CompareTo(a.Code.Length); });
        }

        /// <summary>
        /// Parses the expression; a syntax error or an unknown unit is a UcumParsingException.
        /// </summary>
        public Term Parse(string expression)
        {
            if (String.IsNullOrEmpty(expression))
                throw new UcumParsingException("No unit given");
            // The text is kept for error messages, including the position just past the end when a
            // unit is missing there.
            m_Expression = expression;
            m_Tokens = Lexer.Tokenize(expression);
            m_Index = 0;
            Term term;
            // A leading solidus becomes a term without a component whose Division applies to the
            // whole rest.
            if (Peek(TokenType.Solidus)) {
                m_Index++;
                term = new Term();
                term.Op = Operator.Division;
                term.Next = ParseTerm();
            }
            else
                term = ParseTerm();
            // Every token must be used. For m) parsing stops before the ')' and this reports it as
            // unexpected.
            if (m_Index < m_Tokens.Count)
                throw Error("unexpected '" + m_Tokens[m_Index].Text + "' at position {0}", m_Tokens[m_Index].Position);
            return term;
        }

        private Term ParseTerm()
        {
            Term term = new Term();
            term.Component = ParseComponent();
            // The operator is stored on the left term and the rest is parsed recursively. So a.b/c
            // becomes a (Multiplication) → b (Division) → c, and recursion depth grows with the
            // number of terms.
            if (Peek(TokenType.Period) || Peek(TokenType.Solidus)) {
                term.Op = m_Tokens[m_Index].Type == TokenType.Period ? Operator.Multiplication : Operator.Division;
                m_Index++;
                term.Next = ParseTerm();
            }
            return term;
        }

        private Component ParseComponent()
        {
            if (m_Index >= m_Tokens.Count)
                throw Error("a unit is missing at the end", m_Expression.Length);
            Token token = m_Tokens[m_Index++];
            switch (token.Type) {
                case TokenType.Symbol:
                    int exponent = 1;
                    // A number right after a symbol is its exponent, signed or not. A value too
                    // big for an int is an error instead of wrapping.
                    if (Peek(TokenType.Number)) {
                        Token exp = m_Tokens[m_Index++];
                        if (!Int32.TryParse(exp.Text, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out exponent))
                            throw Error("the exponent at position {0} is too large", exp.Position);
                    }
                    // The symbol is resolved after its exponent is read, and the exponent then
                    // overwrites the 1 that ResolveSymbol sets.
                    Symbol symbol = ResolveSymbol(token);
                    symbol.Exponent = exponent;
                    // An annotation attached to a symbol is dropped, so g{total} parses as plain g
                    // and adds no separate term.
                    if (Peek(TokenType.Comment))
                        m_Index++;
                    return symbol;
                case TokenType.Number:
                    int factor;
                    // A signed number with no symbol before it is an exponent without a unit. A
                    // factor must be unsigned digits only, as NumberStyles.None requires.
                    if (token.Text[0] == '+' || token.Text[0] == '-')
                        throw Error("the exponent at position {0} has no unit", token.Position);
                    if (!Int32.TryParse(token.Text, NumberStyles.None, CultureInfo.InvariantCulture, out factor))
                        throw Error("the number at position {0} is too large", token.Position);
                    return new Factor(factor);
                case TokenType.Comment:
                    return new Annotation(token.Text);
                case TokenType.Open:
                    // Parentheses hold a full term chain, which is returned as one component, and
                    // the closing token must follow it directly.
                    Term inner = ParseTerm();
                    if (!Peek(TokenType.Close))
                        throw Error("the parenthesis at position {0} is not closed", token.Position);
                    m_Index++;
                    return inner;
                default:
                    // Any other token, such as a period, solidus or close, cannot start a
                    // component.
                    throw Error("a unit is missing before '" + token.Text + "' at position {0}", token.Position);
            }
        }

        /// <summary>
        /// The whole symbol is tried as a unit first (cd, Pa, min), then as prefix + metric unit.
        /// </summary>
        private Symbol ResolveSymbol(Token token)
        {
            // A symbol that is both a unit code and a prefix plus a unit resolves to the whole
            // unit code.
            UnitConcept unit = m_Model.FindUnit(token.Text);
            if (unit != null)
                return new Symbol(null, unit, 1);
            // Prefixes are tried longest first. A prefix must leave a non-empty rest, and that
            // rest must be a unit that accepts prefixes; otherwise the next prefix is tried. With
            // prefix k and unit m, km resolves to k + m unless km is itself a unit code.
            foreach (Prefix prefix in m_Prefixes) {
                if (token.Text.Length > prefix.Code.Length && token.Text.StartsWith(prefix.Code, StringComparison.Ordinal)) {
                    unit = m_Model.FindUnit(token.Text.Substring(prefix.Code.Length));
                    if (unit != null && unit.IsMetric)
                        return new Symbol(prefix, unit, 1);
                }
            }
            throw Error("the unit '" + token.Text + "' at position {0} is unknown", token.Position);
        }

        private bool Peek(TokenType type)
        {
            return m_Index < m_Tokens.Count && m_Tokens[m_Index].Type == type;
        }

        /// <summary>
        /// Returns the exception instead of throwing it, so each call site reads throw Error(...)
        /// and the compiler sees that the branch ends there.
        /// </summary>
        private UcumParsingException Error(string format, int position)
        {
            return Lexer.Error(m_Expression, format, position);
        }
    }
}
