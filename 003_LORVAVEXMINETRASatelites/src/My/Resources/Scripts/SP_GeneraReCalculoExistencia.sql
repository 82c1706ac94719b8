CREATE PROCEDURE SP_GeneraReCalculoExistencia(pMes INT, pAnio INT)
BEGIN
  -- Recalcula la existencia de cada articulo (EPRODUCTENC) con los movimientos hasta el fin del mes
  -- indicado: documentos vivos no cancelados de tipos que afectan existencia; las Entradas suman
  -- unidades y costo, las Salidas restan unidades a precio promedio. Exis_TeorU = unidades,
  -- Exis_TeorC = unidades por precio promedio de entrada, Ult_Prec = precio promedio de entrada.
  DECLARE vHasta DATETIME;
  SET vHasta = DATE_ADD(MAKEDATE(pAnio, 1), INTERVAL pMes MONTH);
  UPDATE EPRODUCTENC p
    LEFT JOIN (SELECT d.Codigo,
                      SUM(CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE -IFNULL(d.Cantidad, 0) END) AS Unidades,
                      SUM(CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) ELSE 0 END) AS UnidadesEntrada,
                      SUM(CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0) ELSE 0 END) AS CostoEntrada
                 FROM INV_DocumentoGeneralDET d
                 INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = d.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
                 INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0 AND t.AfectaExistenci = 'S'
                WHERE h.FechaDocumento < vHasta
                GROUP BY d.Codigo) m ON m.Codigo = p.Clave
     SET p.Exis_TeorU = IFNULL(m.Unidades, 0),
         p.Ult_Prec = CASE WHEN IFNULL(m.UnidadesEntrada, 0) > 0 THEN m.CostoEntrada / m.UnidadesEntrada ELSE IFNULL(p.Ult_Prec, 0) END,
         p.Exis_TeorC = IFNULL(m.Unidades, 0) * CASE WHEN IFNULL(m.UnidadesEntrada, 0) > 0 THEN m.CostoEntrada / m.UnidadesEntrada ELSE IFNULL(p.Ult_Prec, 0) END
   WHERE p.num_doc > 0 AND IFNULL(p.AfectaExistencia, 'S') <> 'N';
END
