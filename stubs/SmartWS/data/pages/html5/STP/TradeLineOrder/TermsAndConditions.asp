<html>
<head><title>Trade Line Order : Terms And Conditions</title></head>
<body>
<h1>Trade Line Order: Terms and Conditions</h1>
<p>User {user_id}, version {version}.</p>
<ol>
<li>A trade line drawn on a chart sends its order to the broker when the price meets the line; the user sets its symbol, side, volume and price.</li>
<li>An order sent is the user's own; the user checks the line and the order before accepting them.</li>
<li>Orders are sent only while the program runs and is connected; a price that passes the line while it is not may send no order.</li>
</ol>
</body>
</html>
