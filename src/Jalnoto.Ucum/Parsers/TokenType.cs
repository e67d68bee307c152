/*
 * Lists the token kinds, each with a fixed numeric value.
 */
namespace Jalnoto.Ucum.Parsers
{
    enum TokenType
    {
        /// <summary>
        /// Zero makes None the default value of an unset TokenType.
        /// </summary>
        None = 0,
        Number = 1,
        Symbol = 2,
        Solidus = 3,
        Period = 4,
        Open = 5,
        Close = 6,
        Comment = 7
    }
}
