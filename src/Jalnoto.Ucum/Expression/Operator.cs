namespace Jalnoto.Ucum.Expression
{
    /// <summary>
    /// Operator used between terms of an expression
    /// </summary>
	enum Operator
	{
        /// <summary>
        /// operator is multiplication
        /// </summary>
        Multiplication,
        /// <summary>
        /// operator is division
        /// </summary>
		Division,
        /// <summary>
        /// operator type has not yet been defined
        /// </summary>
		Undefined
	}
}
