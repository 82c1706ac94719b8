CREATE PROCEDURE SP_GeneraApertura(pFecha DATETIME)
BEGIN
  -- Apertura del dia de Inventarios: la fecha del sistema (INV_Config_GeneralENC, num_doc = 1) queda en
  -- el dia indicado, y un aviso "FECHA DE INVENTARIOS" lo dice (d/m/aaaa).
  UPDATE INV_Config_GeneralENC SET fhaSistema = DATE(pFecha) WHERE num_doc = 1;
  INSERT INTO EAVISOENC (num_doc, Fecha, Usuario, Asunto, Mensaje, Estatus)
  SELECT IFNULL(MAX(num_doc), 0) + 1, NOW(), 'INVENT', 'FECHA DE INVENTARIOS',
         CONCAT('Apertura de dia. Fecha de inventarios: ', DAY(pFecha), '/', MONTH(pFecha), '/', YEAR(pFecha)), 'N'
    FROM EAVISOENC;
END
