SELECT h.num_doc AS FOLIO, h.FechaCaptura AS FECHA, CASE WHEN h.Estatus = 1 THEN 'APLICADO' ELSE 'ACTIVO' END AS ESTATUS,
       d.Articulo AS CLAVE, d.Descripcion AS DESCRIPCION, d.Existencia AS EXISTENCIA, d.Unidades AS CONTEO,
       d.Diferencia AS DIFERENCIA, d.PrecioPromedio AS `PRECIO PROMEDIO`, d.Diferencia * d.PrecioPromedio AS `IMPORTE DIFERENCIA`
  FROM INV_InventarioFisicoENC h
  INNER JOIN INV_InventarioFisicoDET d ON d.CVE_ENC = h.CVE_ENC
 WHERE h.num_doc > 0 AND h.num_doc = @NUM_DOC
 ORDER BY d.Articulo
