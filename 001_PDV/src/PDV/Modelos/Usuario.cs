/*
 * Plain holder for a user's ID, Nome, NomeUsuario and CodigoConta with settable properties.
 * Nothing here loads or saves data, so whatever creates a Usuario must fill it in.
 */
namespace PDV.Modelos
{
    public class Usuario
    {
        #region Propriedades

        public int ID
        {
            get;
            set;
        }

        public string Nome
        {
            get;
            set;
        }

        public string NomeUsuario
        {
            get;
            set;
        }

        public string CodigoConta
        {
            get;
            set;
        }

        #endregion Propriedades

        #region Construtor

        public Usuario()
        {
        }

        #endregion Construtor
    }
}
