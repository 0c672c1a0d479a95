using System;

namespace PDV.Enums
{
    /// <summary>
    /// Enum que determina a biblioteca a ser utilizada pelo PDV.
    /// </summary>
    public enum BibliotecaBalancaEnum
    {
        /// <summary>
        /// Scale library the point of sale uses to talk to the scale.
        /// </summary>
        SharpBal,
        OpenAC
    }
}
