<?xml version="1.0" encoding="UTF-8"?>
<osgb:FeatureCollection xmlns:osgb="http://www.ordnancesurvey.co.uk/xml/namespaces/osgb" xmlns:gml="http://www.opengis.net/gml">
  <osgb:addressMember>
    <osgb:Address fid="osgb1000002">
      <osgb:osapr>1000002</osgb:osapr>
      <osgb:point><gml:Point><gml:coordinates>351000.5,111000.5</gml:coordinates></gml:Point></osgb:point>
      <osgb:changeDate>2005-06-07</osgb:changeDate>
      <osgb:deliveryPointAddress>
        <osgb:buildingName>ROSE VILLA</osgb:buildingName>
        <osgb:thoroughfareName>CHURCH LANE</osgb:thoroughfareName>
        <osgb:postTown>HONITON</osgb:postTown>
        <osgb:postcode>EX14 1AA</osgb:postcode>
      </osgb:deliveryPointAddress>
    </osgb:Address>
  </osgb:addressMember>
</osgb:FeatureCollection>
