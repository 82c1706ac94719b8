SELECT h.num_doc AS FOLIO, h.Almacen AS ALMACEN, a.Descripcion AS `NOMBRE ALMACEN`,
       CASE WHEN h.Estatus = 1 THEN 'AUTORIZADO' ELSE 'ACTIVO' END AS ESTATUS, h.DocEntrada AS `DOCUMENTO ENTRADA`,
       h.Observaciones1 AS OBSERVACIONES1, h.Observaciones2 AS OBSERVACIONES2,
       d.Articulo AS CLAVE, d.Descripcion AS DESCRIPCION, d.Existencia AS EXISTENCIA, d.Unidades AS UNIDADES,
       d.PrecioPromedio AS `PRECIO PROMEDIO`, d.Unidades * d.PrecioPromedio AS IMPORTE
  FROM INV_TraspasoAlmacenENC h
  INNER JOIN INV_TraspasoAlmacenDET d ON d.CVE_ENC = h.CVE_ENC
  LEFT JOIN INV_AlmacenesENC a ON a.num_doc > 0 AND a.ProyectoID = h.Almacen
 WHERE h.num_doc > 0 AND h.num_doc = @NUM_DOC
 ORDER BY d.idDet
