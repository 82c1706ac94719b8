CREATE PROCEDURE SP_GeneraCierreDia()
BEGIN
  -- Cierre del dia de Inventarios: la fecha del sistema (INV_Config_GeneralENC, num_doc = 1) pasa al
  -- dia siguiente. Queda un aviso "FECHA DE INVENTARIOS" con la nueva fecha (d/m/aaaa) y uno por cada
  -- articulo cuya existencia quedo por debajo de su minimo.
  DECLARE vFecha DATETIME;
  UPDATE INV_Config_GeneralENC SET fhaSistema = DATE_ADD(DATE(IFNULL(fhaSistema, NOW())), INTERVAL 1 DAY) WHERE num_doc = 1;
  SELECT fhaSistema INTO vFecha FROM INV_Config_GeneralENC WHERE num_doc = 1 LIMIT 1;
  INSERT INTO EAVISOENC (num_doc, Fecha, Usuario, Asunto, Mensaje, Estatus)
  SELECT IFNULL(MAX(num_doc), 0) + 1, NOW(), 'INVENT', 'FECHA DE INVENTARIOS',
         CONCAT('Cierre de dia. Fecha de inventarios: ', DAY(vFecha), '/', MONTH(vFecha), '/', YEAR(vFecha)), 'N'
    FROM EAVISOENC;
  INSERT INTO EAVISOENC (num_doc, Fecha, Usuario, Asunto, Mensaje, Estatus)
  SELECT b.Base + ROW_NUMBER() OVER (ORDER BY p.Clave), NOW(), 'INVENT', 'ARTICULO BAJO EL MINIMO',
         CONCAT('El articulo ', p.Clave, ' ', IFNULL(p.Descripcion, ''), ' tiene existencia ', CAST(IFNULL(p.Exis_TeorU, 0) AS DECIMAL(18,2)),
                ' y su minimo es ', CAST(IFNULL(p.CantidadMinima, 0) AS DECIMAL(18,2)), '.'), 'N'
    FROM EPRODUCTENC p
    CROSS JOIN (SELECT IFNULL(MAX(num_doc), 0) AS Base FROM EAVISOENC) b
   WHERE p.num_doc > 0 AND IFNULL(p.CantidadMinima, 0) > 0 AND IFNULL(p.Exis_TeorU, 0) < p.CantidadMinima;
END
