' Reads a Shift_JIS text file of fixed-width records, one per line, into pairs of entities for the
' base reader's row events. The record width is the sum of every field's MaxLength, counted in
' bytes. For each line, Open creates two entities and runs the base InitRecord on them. It then
' raises FiexdDataReading so a handler can mark the row skipped, and checks the line's byte length
' with SetRecordReadStatus. Only rows that are neither in error nor skipped have their fields
' sliced by byte offset and are sent to OnReadDataEvents.
Imports System.IO
Imports ZenneNo.Entity
Imports ZenneNo.Errors
Imports ZenneNo.Forms
Imports ZenneNo.Utility

Namespace IO

    Public Class ImportFixedReader(Of readEntity As ImportDataFixedEntityBase)
        Inherits ImportDataReader(Of readEntity)

        ''' <summary>
        ''' Raised with the raw line before any length check or field split. Its IsSkipRow is copied
        ''' onto both entities.
        ''' </summary>
        Public Event FiexdDataReading(sender As Object, e As FixedDataReadingEventArgs)

        Public Sub New(ByVal setting As ImportDataSetting)
            MyBase.New(setting)
        End Sub

        ''' <summary>
        ''' This empty override means any call the base class makes through InitRecord does nothing.
        ''' PreInitRecord runs the base version directly, so here it happens right after Open
        ''' creates the two entities.
        ''' </summary>
        Protected Friend Overrides Sub InitRecord(entityImp As readEntity, entityEdit As readEntity)
        End Sub

        Protected Friend Sub PreInitRecord(entityImp As readEntity, entityEdit As readEntity)
            MyBase.InitRecord(entityImp, entityEdit)
        End Sub

        Public Sub Open(ByVal fpath As String)

            Me.InitRead()

            Using rd As New StreamReader(fpath, Text.Encoding.GetEncoding("shift_jis"))

                Dim setRecordLength As Integer
                Dim EntityPropinfoList As List(Of Reflection.PropertyInfo) = Me.GetEntityPropertyInfoIndex()

                Dim rowCount As Integer = 0
                setRecordLength = 0
                ' Example: fields of 10, 20 and 5 bytes give a record of 35 bytes, and a line must
                ' match that length exactly to succeed.
                For Each fld As ImportDataField In Me.FieldSettingCtrl.Fields
                    setRecordLength = setRecordLength + fld.MaxLength
                Next
                While rd.Peek <> -1

                    Dim readLine As String = rd.ReadLine()
                    rowCount += 1
                    Dim enImp As readEntity = Activator.CreateInstance(GetType(readEntity))
                    Dim enEdit As readEntity = Activator.CreateInstance(GetType(readEntity))
                    Me.PreInitRecord(enImp, enEdit)
                    Dim readLineEventInfo As New FixedDataReadingEventArgs With {.ReadRowNo = rowCount, .ReadLine = readLine}
                    RaiseEvent FiexdDataReading(Me, readLineEventInfo)
                    enImp.IsSkipRow = readLineEventInfo.IsSkipRow
                    enEdit.IsSkipRow = readLineEventInfo.IsSkipRow
                    ' ---------------------------------------------------
                    ' レコード単位のデータチェック
                    ' ---------------------------------------------------
                    Dim lstEntity As New List(Of Object)
                    lstEntity.Add(enImp)
                    lstEntity.Add(enEdit)

                    Dim recordReadStatus As ImportDataFixedEntityBase.RecordReadStatusList = Me.SetRecordReadStatus(readLine, setRecordLength, rowCount)

                    For Each inst As Object In lstEntity
                        Dim fixedEnt As ImportDataFixedEntityBase = CType(inst, ImportDataFixedEntityBase)
                        fixedEnt.ReadRowNo = rowCount
                        fixedEnt.RecordReadStatus = recordReadStatus
                    Next

                    ' Rows in error or marked skipped go no further: their fields stay unset and
                    ' OnReadDataEvents is not raised for them.
                    If enImp.IsErrorRow Then Continue While
                    If enImp.IsSkipRow Then Continue While

                    ' ---------------------------------------------------
                    ' フィールド単位データのセット
                    ' ---------------------------------------------------
                    Dim fstart As Integer = 0
                    ' fstart advances by MaxLength for every field, fillers included, so later
                    ' fields keep their offsets. With fields of 4 and 2 bytes, the second field
                    ' starts at byte 4.
                    For i As Integer = 0 To Me.FieldSettingCtrl.Fields.Count - 1
                        Dim fld As ImportDataField = Me.FieldSettingCtrl.Fields(i)
                        Dim byteField As String = SharedString.ByteSubString(readLine, fstart, fld.MaxLength)
                        Dim dispField As String = byteField
                        Me.FieldTrim(byteField, dispField, fld)

                        fstart += fld.MaxLength
                        ' A filler with no property of its name is read past.
                        If EntityPropinfoList(i) Is Nothing Then Continue For
                        EntityPropinfoList(i).SetValue(enImp, byteField, Nothing)
                        EntityPropinfoList(i).SetValue(enEdit, dispField, Nothing)
                    Next

                    Dim _irde As New ReadDataEntityWroteEventArgs(Of readEntity) With {.ReadRowNo = rowCount, .EntityForImport = enImp, .EntityForEdit = enEdit}
                    Me.OnReadDataEvents(Me, _irde)
                End While
            End Using

        End Sub

        ''' <summary>
        ''' The reader holds nothing of its own to release; the Using in Open closes the file.
        ''' </summary>
        Public Overrides Sub Dispose()
            Try
            Finally
                MyBase.Dispose()
            End Try
        End Sub

        Private Function SetRecordReadStatus(ByVal readLine As String, ByVal lenSetRecord As Integer, ByVal readRowNo As Integer) As ImportDataFixedEntityBase.RecordReadStatusList

            Dim lenReadLine As Integer = SharedString.GetByteCount(readLine)
            Dim em As InputErrorMessageImport = Me.FieldSettingCtrl.ErrorMsg

            ' The exact match is tested first, so a 35-byte line against a 35-byte record gives
            ' Success. A line of 0 bytes gives NullLine, 30 gives LengthUnder and 40 gives
            ' LengthOver, each with $param1$ in the message replaced by 35.
            Select Case lenReadLine
                Case lenSetRecord
                    Return ImportDataFixedEntityBase.RecordReadStatusList.Success
                Case Is <= 0
                    Me.SetErrorRow(em.ErrMsgEmptyLine, readRowNo)
                    Return ImportDataFixedEntityBase.RecordReadStatusList.NullLine
                Case Is < lenSetRecord
                    Me.SetErrorRow(em.ErrMsgLengthUnder.Replace("$param1$", lenSetRecord.ToString), readRowNo)
                    Return ImportDataFixedEntityBase.RecordReadStatusList.LengthUnder
                Case Is > lenSetRecord
                    Me.SetErrorRow(em.ErrMsgLengthOver.Replace("$param1$", lenSetRecord.ToString), readRowNo)
                    Return ImportDataFixedEntityBase.RecordReadStatusList.LengthOver
            End Select

        End Function

    End Class

End Namespace
