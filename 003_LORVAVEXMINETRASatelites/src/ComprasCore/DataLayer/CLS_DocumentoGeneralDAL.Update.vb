' Saves changes to an existing general purchasing document by turning its header and line items
' into field lists of name, value and optional type, then handing them to the shared eBOOK
' UpdateinBook routine. Update reads the header properties of a CLS_DocumentoGeneralInfo into one
' list. It then builds one list for each CLS_DocumentoGeneralDETInfo in the Detalle collection.
' Both go in a single call, together with the document Id, the class's BookName and the system
' connection string, and the integer that call returns becomes the method's result. Any failure, a
' missing document included, reaches the caller as a new Exception whose message is prefixed with
' the class and method name and is also written to the console.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.ComprasCore.EntityObjects

Namespace ComprasCore.DataLayer

	Partial Public Class CLS_DocumentoGeneralDAL

		''' <summary>
		''' Returns whatever UpdateinBook returns; apart from the Nothing test, this method does no
		''' counting or checking of its own. The entity must already carry the Id of the record
		''' being changed, because .Id is passed alongside the field lists.
		''' </summary>
		Public Overloads Function Update(ByVal EntityObject As CLS_DocumentoGeneralInfo) As Integer
			Try
				' A Nothing entity does not return zero. It falls to the Else branch and throws,
				' and the Catch below then wraps that exception.
				If EntityObject IsNot Nothing Then

					With EntityObject
						' Header values are added in a fixed order, and each entry pairs a field
						' name string with a property value. The string, not the property name,
						' decides which field receives the value, so renaming a property leaves
						' the written field unchanged.
						Dim MasterrecordValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
						' Entries that pass a FieldType tag their value for UpdateinBook: NUMERIC
						' for amounts, rates and document numbers, DATE_ for the dates, BOOLEAN_
						' for one flag and LIST_DISTINCT_STR for two keys.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipodeDocumento", .TipodeDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						' Entries without a third argument, like this one, take whatever type the
						' two-argument CLS_FieldValues constructor gives them. Making such a field
						' numeric or a date means adding the FieldType here.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", .ClaveProveedor))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreProveedor", .NombreProveedor))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDepartamen", .ClaveDepartamen))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreDepartame", .NombreDepartame))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", .Estatus))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoDescuento", .TipoDescuento))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .Descuento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						' The totals TotalSubTotal, TotalIVA, TotalDescuentos and TotalGeneral are
						' sent as already held on the entity. Nothing here recalculates them from
						' the detail lines.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalSubTotal", .TotalSubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalIVA", .TotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalDescuentos", .TotalDescuentos, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalGeneral", .TotalGeneral, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipodeIVA", .TipodeIVA))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Factura", .Factura))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OrdendeCompra", .OrdendeCompra))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones1", .Observaciones1))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Documento", .Documento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF1", .REF1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REF2", .REF2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						' FechaDocumento, FechaEntrega and FechaOrdendeCom are the only header
						' fields tagged DATE_, and their values are passed as the entity holds
						' them.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaDocumento", .FechaDocumento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVA", .RetIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISR", .RetISR, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetFlete", .RetFlete, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetIVAxArren", .RetIVAxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetISRxArren", .RetISRxArren, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GranTotal", .GranTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IEPS", .IEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizada", .Autorizada))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("QuienAutoriza", .QuienAutoriza))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ProcesadaOC", .ProcesadaOC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcTotalIVA", .PorcTotalIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TiempoEntrega", .TiempoEntrega))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaEntrega", .FechaEntrega, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Uso", .Uso))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRequisicion", .NumRequisicion))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumReqCompra", .NumReqCompra))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoSD", .DoctoSD, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRA", .DoctoRA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoRC", .DoctoRC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DoctoOrigen", .DoctoOrigen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Prioridad", .Prioridad))
						' Definitiva is the only header field tagged BOOLEAN_. Autorizada,
						' ProcesadaOC and FueFaltante look like flags but use the constructor's
						' default type.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Definitiva", .Definitiva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN_))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FueFaltante", .FueFaltante))
						' ClaveProveedSAP and CentroDeCosto are the only fields in either list
						' tagged LIST_DISTINCT_STR.
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedSAP", .ClaveProveedSAP, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LIST_DISTINCT_STR))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CentroDeCosto", .CentroDeCosto, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.LIST_DISTINCT_STR))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalOC", .TotalOC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Monto", .Monto, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipodeCambio", .TipodeCambio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionOrde", .DescripcionOrde))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumerodeProveed", .NumerodeProveed))
						MasterrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaOrdendeCom", .FechaOrdendeCom, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DATE_))
						'****** SECCION DE DETALLE *******

						Dim BldetailrecordValues As List(Of List(Of CLS_FieldValues)) = New List(Of List(Of CLS_FieldValues))


						' One inner list is built for each line item, in the order Detalle yields
						' them, so position i of BldetailrecordValues matches item i. An empty
						' Detalle sends an empty outer list. A Detalle of Nothing makes the For
						' Each fail, and the Catch rewraps that error like any other.
						For Each Det As CLS_DocumentoGeneralDETInfo In EntityObject.Detalle
							' A new list is created for each item so that every row is a separate
							' object. Reusing one list would leave every entry of the outer list
							' pointing at the same fields.
							Dim DetrecordValues As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
							With Det
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
								' Quantities, prices and tax rates are NUMERIC. SubTotal, ValorIVA
								' and ValorIEPS are sent as stored on the item, not derived here
								' from Cantidad, PrecioUnitario or the rates.
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PrecioUnitario", .PrecioUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", .SubTotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("REFDET1", .REFDET1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIVA", .PorcIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcIEPS", .PorcIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIVA", .ValorIVA, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorIEPS", .ValorIEPS, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Notas", .Notas))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSurtir", .CantSurtir, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Existencia", .Existencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantCompra", .CantCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Minimo", .Minimo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Maximo", .Maximo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantSalidas", .CantSalidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqCompra", .CantReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocSalida", .DocSalida, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqCompra", .DocReqCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DocReqAlmacen", .DocReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantReqAlmacen", .CantReqAlmacen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantAutCompra", .CantAutCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantFaltante", .CantFaltante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioProveedor", .FolioProveedor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NUMERIC))
								' Autorizado is the only detail field tagged BOOLEAN_. Codigo,
								' Descripcion and Notas use the default type.
								DetrecordValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Autorizado", .Autorizado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.BOOLEAN_))
							End With 'Det
							BldetailrecordValues.Add(DetrecordValues)
						Next 'Det

						' Header and lines go out together in this one call, with .Id, BookName
						' from this class and CONFIG.SystemConnectionString. They are never
						' written separately here, and the integer result is returned to the
						' caller unchanged.
						Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, MasterrecordValues,
						BldetailrecordValues, .Id, CONFIG.SystemConnectionString)
					End With 'EntityObject
				Else
					' This is thrown inside the Try, so the caller actually receives
					' "CLS_DocumentoGeneralDAL.Update: No recibí el parámetro de Documento
					' General."
					Throw New System.Exception("No recibí el parámetro de Documento General.")
				End If
			Catch ex As Exception
				' Every exception gets the class and method prefix, whether it comes from the
				' Nothing check, from building the lists or from UpdateinBook. For example, a
				' message "X" becomes "CLS_DocumentoGeneralDAL.Update: X".
				Dim msg As String = String.Format("CLS_DocumentoGeneralDAL.Update: {0}", ex.Message)
				' The message is written to the console before the new exception is thrown, so it
				' appears there even if the caller handles the exception.
				Console.WriteLine(msg)
				' A new plain Exception is thrown carrying only the message. Callers cannot catch
				' by the original exception type, nor reach that exception as InnerException.
				Throw New System.Exception(msg)
			End Try

		End Function

	End Class
End Namespace
