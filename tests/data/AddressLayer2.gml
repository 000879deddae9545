<?xml version="1.0" encoding="UTF-8"?>
<osgb:FeatureCollection xmlns:osgb="http://www.ordnancesurvey.co.uk/xml/namespaces/osgb" xmlns:gml="http://www.opengis.net/gml">
  <osgb:addressMember>
    <osgb:Address fid="osgb1000003">
      <osgb:theme>Postal</osgb:theme>
      <osgb:osapr>1000003</osgb:osapr>
      <osgb:point><gml:Point><gml:coordinates>352000,112000</gml:coordinates></gml:Point></osgb:point>
      <osgb:deliveryPointAddress>
        <osgb:buildingNumber>2</osgb:buildingNumber>
        <osgb:thoroughfareName>NEW STREET</osgb:thoroughfareName>
        <osgb:postTown>HONITON</osgb:postTown>
        <osgb:postcode>EX14 1BB</osgb:postcode>
      </osgb:deliveryPointAddress>
    </osgb:Address>
  </osgb:addressMember>
  <osgb:addressMember>
    <osgb:Address fid="osgb1000004">
      <osgb:theme>Topographic</osgb:theme>
      <osgb:osapr>1000004</osgb:osapr>
      <osgb:deliveryPointAddress>
        <osgb:thoroughfareName>NEW STREET</osgb:thoroughfareName>
        <osgb:postTown>HONITON</osgb:postTown>
      </osgb:deliveryPointAddress>
    </osgb:Address>
  </osgb:addressMember>
</osgb:FeatureCollection>
