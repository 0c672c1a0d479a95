' Grade (DataGridView) cujas colunas se acham pelo nome sem distinguir maiúsculas, como o código espera
' do Windows Forms; o do Mono distingue, e Columns("VALOR") não acharia a coluna "Valor" do SELECT.
' O Mono também dispara CellClick antes de selecionar a linha clicada; o Windows a seleciona antes.
Namespace Pdv
Public Class GradePdv
    Inherits DataGridView

    Protected Overrides Sub OnCellClick(e As DataGridViewCellEventArgs)
        If e.RowIndex >= 0 AndAlso SelectionMode = DataGridViewSelectionMode.FullRowSelect Then Rows(e.RowIndex).Selected = True
        MyBase.OnCellClick(e)
    End Sub

    Public Shadows ReadOnly Property Columns As ColunasDaGrade
        Get
            Return New ColunasDaGrade(MyBase.Columns)
        End Get
    End Property

    Public Class ColunasDaGrade
        Implements IEnumerable

        Private ReadOnly colunas As DataGridViewColumnCollection

        Friend Sub New(colunas As DataGridViewColumnCollection)
            Me.colunas = colunas
        End Sub

        Default Public ReadOnly Property Item(nome As String) As DataGridViewColumn
            Get
                For Each coluna As DataGridViewColumn In colunas
                    If String.Equals(coluna.Name, nome, StringComparison.OrdinalIgnoreCase) Then Return coluna
                Next
                Return Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(índice As Integer) As DataGridViewColumn
            Get
                Return colunas(índice)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return colunas.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return colunas.GetEnumerator()
        End Function
    End Class
End Class
End Namespace
