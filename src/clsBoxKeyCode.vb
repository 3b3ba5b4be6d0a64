Imports System.IO
Imports System.Management
Public Class clsBoxKeyCode
    ''' <summary>
    ''' Product name. Its length sets both how many code groups GenerateProductPcCode yields and how
    ''' many characters each group has.
    ''' </summary>
    Private myProductName As String
    ''' <summary>
    ''' Full path of the key file, built as directory\productName.key. It holds one accepted key per
    ''' line, in code-group order.
    ''' </summary>
    Private myFileKey As String

    Public Sub New(productName As String, directoryPath As String)
        myProductName = productName
        myFileKey = directoryPath & "\" & productName & ".key"

    End Sub
    ''' <summary>
    ''' Solo Se usa para generar llaves, creando un Input Box con la cantidad de grupos luego genera el form de registración y muestra los codigos del producto, pc y la key
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GenerateKey()

        ' The typed group count drives both dialogs. It has to equal the product-name length on
        ' the machine being registered, because that is how many code groups ValidateInputKey
        ' shows.
        Dim intKeyParts As Integer = CIntVal(InputBox("Indique el NUMERO de grupos", "infoBOX Key Generator", "5"))
        With New clsBoxInput
            .fnHeader("infoBOX Key Generator")
            .fnAddLabel("", "Código del producto")
            For itr As Integer = 1 To intKeyParts
                .fnAddInputText(itr.ToString())
            Next
            ' A second dialog is built only on OK. It lists the typed codes uppercased and, below
            ' them, one key field per group.
            If .fnShowOkCancel("infoBOX Key Generator") = DialogResult.OK.ToString Then
                Dim frmResult As New clsBoxInput
                frmResult.fnHeader("infoBOX Key Generator")
                frmResult.fnAddLabel("code", "Código del producto")

                For itr As Integer = 1 To intKeyParts
                    frmResult.fnAddLabel(itr.ToString, , .fnGetText(itr.ToString).ToUpper)
                Next

                frmResult.fnAddLabel("key", "Clave del producto")

                ' Key fields are added from the last group down to the first, the same reversed
                ' order ValidateInputKey uses for its entry fields, so each key sits in the
                ' matching position. Codes are uppercased before hashing because GenerateCode
                ' uppercases the codes shown on the machine being registered.
                For itr As Integer = intKeyParts To 1 Step -1
                    frmResult.fnAddInputText(itr.ToString(), , GenerateKey(.fnGetText(itr.ToString).ToUpper))
                Next

                frmResult.fnShowOkCancel("infoBOX Key Generator")
            End If
        End With
    End Sub
    Public Function CheckFileKey() As Boolean
        If My.Computer.FileSystem.FileExists(myFileKey) Then
            ' The file must contain one line per code group. The lines are compared, in order,
            ' with the key recomputed from this machine's codes.
            Dim reader As New StreamReader(myFileKey)
            Dim readerResult As Boolean = True

            Dim productCode As List(Of String) = GenerateProductPcCode()
            For itr As Integer = 0 To productCode.Count - 1
                ' And (not AndAlso) keeps reading every line even after a mismatch. A single wrong
                ' or missing line makes the result False.
                readerResult = (readerResult And reader.ReadLine() = GenerateKey(productCode(itr)))
            Next

            reader.Close()
            Return readerResult
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' este es el que tiene que usarse siempre en el programa para validar si está ok la key del producto
    ''' al ejecutarse la primera vez, muestra el form de registración y en la segunda y sucesivas oculta y no muestra el form.
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function ValidateInputKey() As Boolean
        Dim productCode As List(Of String) = GenerateProductPcCode()
        Dim productCheck As Boolean = False

        ' Once a valid key file exists, this returns True without showing any form. Only a missing
        ' or mismatching file leads to the registration dialog.
        If Not CheckFileKey() Then
            With New clsBoxInput
                .fnHeader("infoBOX - Registración", "ingrese la clave de su producto")
                .fnAddLabel("code", "Código del producto")
                For itr As Integer = 0 To productCode.Count - 1
                    .fnAddLabel(, , productCode(itr))
                Next

                .fnAddLabel("key", "Clave del producto")
                ' Entry fields are named "0" to count-1 but added in reverse. Their names, not
                ' their on-screen order, tie each entry to its code group.
                For itr As Integer = productCode.Count - 1 To 0 Step -1
                    .fnAddInputText(itr.ToString())
                Next

                If .fnShowOkCancel("infoBOX - Registración") = DialogResult.OK.ToString Then
                    productCheck = True
                    For itr As Integer = 0 To productCode.Count - 1
                        ' Every entry, uppercased, must equal the key recomputed for its group.
                        ' One mismatch rejects the whole registration, and nothing is written.
                        productCheck = (productCheck And .fnGetText(itr.ToString).ToUpper = GenerateKey(productCode(itr).ToString))
                    Next

                    If productCheck Then
                        ' Writing the accepted entries in group order produces exactly the layout
                        ' CheckFileKey reads, so later calls skip the form. Any existing file is
                        ' overwritten.
                        Dim writer As New StreamWriter(myFileKey)
                        For itr As Integer = 0 To productCode.Count - 1
                            writer.WriteLine(.fnGetText(itr.ToString).ToUpper)
                        Next
                        writer.Close()
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End With
        Else
            Return True
        End If
    End Function

    Private Function GenerateProductPcCode() As List(Of String)
        Dim productPcCode As New List(Of String)
        ' The base string joins the product-derived digits with the hardware values (processor id,
        ' BIOS serial and total memory in bytes), so the codes differ from machine to machine.
        Dim productPcCodeBase As String = GenerateProductCode(myProductName) & GeneratePcCode()

        ' There is one group per product-name character. With a 5-character name, group k takes
        ' base characters k, k+5, k+10, k+15 and k+20, giving 5 groups of 5 characters.
        For itr As Integer = 1 To myProductName.Length
            productPcCode.Add(GenerateCode(productPcCodeBase, itr, myProductName.Length))
        Next

        Return productPcCode
    End Function
    Private Function GenerateKey(ByVal code As String) As String
        Dim wd As Integer
        Dim sum As Double = 0
        ' Exponents cycle by position: positions 1, 4, 7... are squared, positions 2, 5, 8... are
        ' cubed, and positions 3, 6, 9... are taken as is.
        For itr As Integer = 1 To code.Length
            wd = itr Mod 3
            sum += Asc(Mid(code, itr, 1)) ^ (wd + 1)
        Next
        ' The key keeps the code's length: it is the reversed code followed by the sum, cut to the
        ' rightmost code.Length characters. For "AB", 65^2 + 66^3 = 291721, and "BA291721" gives
        ' "21".
        Return Right(StrReverse(code) & sum.ToString, code.Length)
    End Function
    Private Function GenerateProductCode(ByVal productName As String) As String
        Dim value As Integer = 0
        For itr As Integer = 1 To productName.Length
            value *= Asc(Mid(productName, itr, 1))
        Next
        Return Right(value.ToString, productName.Length)
    End Function
    Private Function GeneratePcCode() As String
        Return ManagmentObjectSearcher("ProcessorId", "Win32_Processor") & ManagmentObjectSearcher("SerialNumber", "Win32_BIOS") & My.Computer.Info.TotalPhysicalMemory.ToString

    End Function
    Private Function ManagmentObjectSearcher(ByVal strParameterName As String, ByVal strParameterKey As String) As String
        Try
            ' Runs a WMI query over every instance of the given class and returns the first
            ' property whose name matches case-insensitively.
            Dim searcher As New ManagementObjectSearcher("Select * from " + strParameterKey)
            Dim information As ManagementObjectCollection = searcher.Get()

            For Each Item As ManagementObject In information
                For Each MProperty As PropertyData In Item.Properties
                    If (StrComp(strParameterName, MProperty.Name, CompareMethod.Text) = 0) Then
                        Return MProperty.Value.ToString()
                    End If
                Next
            Next
            ' An empty string is returned when no instance has that property, and also after a
            ' query error has been shown, so the PC code simply lacks that part.
            Return ""
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsBoxKeyCode.ManagmentObjectSearcher", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function
    '''//Utilizada para generar de la cadena codeBase los bytes
    '''//donde el parámetro start es el byte inicial y chars
    '''//la cantidad de bytes que necesitamos. Ej. GenerateCode("ABCDEFG", 2, 5) 
    '''//retornaria "BGECA"
    Private Function GenerateCode(ByVal codeBase As String, ByVal start As Integer, ByVal chars As Integer) As String
        ' Each pick advances by chars. When the position passes the end, codeBase is doubled
        ' rather than wrapped, and the loop repeats until chars characters have been collected.
        Dim code As String = ""
        Do
            If codeBase.Length >= start Then
                code += Mid(codeBase, start, 1)
                start += chars
            Else
                codeBase += codeBase
            End If
        Loop While code.Length < chars
        Return code.ToUpper
    End Function
End Class
