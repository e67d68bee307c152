/*
 * Turns a unit expression into a flat list of tokens in one left-to-right pass, and each token
 * records the 0-based index where it starts. The single characters . / ( ) each become their own
 * token, and a brace pair becomes a Comment token holding only its inner text. A run of digits
 * becomes a Number, except that 10* and 10^ become a Symbol; a sign followed by digits also
 * becomes a Number. Anything else is read as a Symbol up to the next separator, digit or sign.
 * Errors go through Error, which turns the index into a 1-based position in the message.
 */
namespace Jalnoto.Ucum.Parsers
{
    using System;
    using System.Collections.Generic;
    using Jalnoto.Ucum.Exceptions;

    /// <summary>
    /// A token of a unit expression; Position is the 0-based index of its first character.
    /// </summary>
    internal struct Token
    {
        public TokenType Type;
        public string Text;
        public int Position;

        public Token(TokenType type, string text, int position)
        {
            Type = type;
            Text = text;
            Position = position;
        }
    }

    /// <summary>
    /// Splits a UCUM unit expression into tokens: symbols (prefix and atom, [..] included,
    /// 10* and 10^), numbers (factors and exponents, exponents may be signed), . / ( ) and
    /// annotations {..} (Comment).
    /// </summary>
    internal static class Lexer
    {
        public static List<Token> Tokenize(string expression)
        {
            List<Token> tokens = new List<Token>();
            int i = 0;
            while (i < expression.Length) {
                char c = expression[i];
                int start = i;
                switch (c) {
                    case '.':
                        // The post-increment gives the token the current index and then moves past
                        // the character; continue skips the digit, sign and symbol checks below.
                        tokens.Add(new Token(TokenType.Period, ".", i++));
                        continue;
                    case '/':
                        tokens.Add(new Token(TokenType.Solidus, "/", i++));
                        continue;
                    case '(':
                        tokens.Add(new Token(TokenType.Open, "(", i++));
                        continue;
                    case ')':
                        tokens.Add(new Token(TokenType.Close, ")", i++));
                        continue;
                    case '{':
                        // The first '}' after the opening brace ends the annotation. For "{cells}"
                        // at index 0, end is 6, the text is Substring(1, 5) = "cells", and reading
                        // resumes at 7.
                        int end = expression.IndexOf('}', i);
                        if (end < 0)
                            throw Error(expression, "the annotation starting at position {0} is not closed", i);
                        tokens.Add(new Token(TokenType.Comment, expression.Substring(i + 1, end - i - 1), i));
                        i = end + 1;
                        continue;
                }
                if (Char.IsDigit(c)) {
                    while (i < expression.Length && Char.IsDigit(expression[i]))
                        i++;
                    string digits = expression.Substring(start, i - start);
                    // Only exactly "10" followed by '*' or '^' is merged. "10*3" gives Symbol
                    // "10*" and then Number "3", while "100*" stays Number "100" and the '*'
                    // starts a symbol.
                    if (digits == "10" && i < expression.Length && (expression[i] == '*' || expression[i] == '^')) {
                        i++;
                        tokens.Add(new Token(TokenType.Symbol, expression.Substring(start, 3), start));
                    }
                    else
                        tokens.Add(new Token(TokenType.Number, digits, start));
                    continue;
                }
                // A sign only starts a signed exponent. In "s-2", the symbol "s" stops at '-',
                // which then yields Number "-2"; a sign with no digit after it, as in "m-",
                // throws.
                if (c == '+' || c == '-') {
                    i++;
                    if (i >= expression.Length || !Char.IsDigit(expression[i]))
                        throw Error(expression, "the sign at position {0} is not followed by an exponent", start);
                    while (i < expression.Length && Char.IsDigit(expression[i]))
                        i++;
                    tokens.Add(new Token(TokenType.Number, expression.Substring(start, i - start), start));
                    continue;
                }
                // These characters can never start a token. For "m}", the '}' at index 1 is
                // reported as position 2.
                if (Char.IsWhiteSpace(c) || c == '}' || c == ']')
                    throw Error(expression, "unexpected character '" + c + "' at position {0}", i);
                // a symbol: everything up to a separator, a digit or a sign; [..] is read as a whole
                while (i < expression.Length) {
                    c = expression[i];
                    // A bracketed part is skipped as a whole up to its first ']', so digits,
                    // periods or signs inside it do not end the symbol.
                    if (c == '[') {
                        int close = expression.IndexOf(']', i);
                        if (close < 0)
                            throw Error(expression, "the bracket at position {0} is not closed", i);
                        i = close + 1;
                        continue;
                    }
                    if (c == '.' || c == '/' || c == '(' || c == ')' || c == '{' || c == '}' || c == ']'
                        || c == '+' || c == '-' || Char.IsDigit(c) || Char.IsWhiteSpace(c))
                        break;
                    i++;
                }
                tokens.Add(new Token(TokenType.Symbol, expression.Substring(start, i - start), start));
            }
            return tokens;
        }

        internal static UcumParsingException Error(string expression, string format, int position)
        {
            // The position is put in by Replace rather than by String.Format, so only the outer
            // message is formatted; index 1 becomes "position 2".
            return new UcumParsingException(String.Format("Unit '{0}': {1}", expression, format.Replace("{0}", (position + 1).ToString())));
        }
    }
}
