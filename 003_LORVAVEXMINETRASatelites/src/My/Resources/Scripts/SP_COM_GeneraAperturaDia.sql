CREATE PROCEDURE SP_COM_GeneraAperturaDia(pFecha DATETIME)
BEGIN
  -- Apertura del dia de Compras: la fecha del sistema de Compras (COM_Config_GeneralENC, num_doc = 1)
  -- queda en el dia indicado, y un aviso "FECHA DE COMPRAS" lo dice (d/m/aaaa).
  UPDATE COM_Config_GeneralENC SET fhaSistema = DATE(pFecha) WHERE num_doc = 1;
  INSERT INTO EAVISOENC (num_doc, Fecha, Usuario, Asunto, Mensaje, Estatus)
  SELECT IFNULL(MAX(num_doc), 0) + 1, NOW(), 'COMPRAS', 'FECHA DE COMPRAS',
         CONCAT('Apertura de dia. Fecha de compras: ', DAY(pFecha), '/', MONTH(pFecha), '/', YEAR(pFecha)), 'N'
    FROM EAVISOENC;
END
