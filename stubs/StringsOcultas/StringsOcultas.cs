// Stand-in for the missing hidden-string class of frmPagamento.cs: decodes nothing and returns an empty string for every id.
namespace A
{
    public static class cc03bc2061758a3e63e4cbb2605311bd9
    {
        public static string cedb65818ce9e953d6502913e4c731d32(int id) => string.Empty;
    }
}
